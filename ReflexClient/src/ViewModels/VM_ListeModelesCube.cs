using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Fenetres;
using ReflexClient.WinForm;
using ReflexCube;
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows;
using System.Windows.Input;
using CalreVo.Kernel;
using CalreVo.Wpf;

namespace ReflexClient.ViewModels
{
    /// <summary>
    /// ViewModel de la fenêtre montrant la liste des documents de type Modèles CUBE
    /// </summary>
    public partial class VM_ListeModelesCube : VM_ListeDocsBase
    {
        #region CHAMPS

        claAppXmldoc _oAppLayerXmlDoc;
        eTypeCube _oTypeCube;
        string _NomCube;
        dsXmldoc0 _ds_DetailDoc;
        dsXmldoc0 _ds_ListDetailDoc;
        dsXmldoc0.crmd_xmldocRow _row_DetailDoc;
        Dictionary<eTypeCube, string> _dic_memo_filtre;
        bool _Acces_Synchro_Cubes;
        bool _chk_favoris;
        bool _chk_recents;
        bool _chk_nouveaux;
        bool _DisableMultiSelection;
        ICommand _cmd_Charger_Liste_Modeles;
        int _id_enreg_Ouvert = -1;
        bool _Switch_vue_cubes = true;
        string _txt_rechercher = string.Empty;

        #endregion

        #region CONSTRUCTEURS ET INITIALISATION

        /// <summary>
        /// Le constructeur publique
        /// </summary>
        /// <param name="p_oBag"></param>
        /// <param name="p_oBaseCliente"></param>
        /// <param name="p_oUser"></param>
        /// <param name="p_Id_Page"></param>
        public VM_ListeModelesCube(claBag p_oBag, ClaAppLayer p_oBaseCliente,
            claWinUser p_oUser, ePage p_Id_Page)
            : base(p_oBag, p_oBaseCliente, p_oUser, p_Id_Page)
        {
            ds_DetailDoc = new dsXmldoc0();
            ds_ListDetailDoc = new dsXmldoc0();

            ds_DetailDoc.crmd_xmldoc.IdentifyColumns();
            ds_DetailDoc.crmd_xmldoc_part.IdentifyColumns();
            ds_ListDetailDoc.crmd_xmldoc.IdentifyColumns();
            ds_ListDetailDoc.crmd_xmldoc_part.IdentifyColumns();

            dic_memo_filtre = new Dictionary<eTypeCube, string>();

            Messenger_Abonner_ModelesCubes();
        }

        /// <summary>
        /// Permet d'effectuer tous les chargements de données lors de la première
        /// activation de la vue.
        /// </summary>
        public void Charger_vue()
        {
            if (_ViewModel_est_Initialise)
            {
                // Recharger les données dynamiques (si applicable)
                Reafficher_vue();
            }
            else
            {
                // Définir ici le chargement de la première activation
                Initialiser_ViewModel();
            }
        }

        /// <summary>
        /// Le modèle de recharge des données actualisable (recharge
        /// également quand la page redevient active).
        /// </summary>
        public void Recharger_donnees(bool p_page_est_active)
        {
        }

        /// <summary>
        /// La routine d'initialisation est appelée lorsque la vue demande une première
        /// activation.
        /// </summary>
        void Initialiser_ViewModel()
        {
            _ViewModel_est_Initialise = true;

            // Déclenche un event vers la page, indiquant le succès de l'initialisation.
            Raise_ViewModel_Initialized(new EventArgs());
        }

        /// <summary>
        /// Permet de provoquer un rafraichissement de l'affichage sans aucune intervention sur les données.
        /// </summary>
        public void Reafficher_vue()
        {
            // Avertir la vue de synchroniser l'affichage avec le modèle
            Raise_ListeDocuments_Actualisation();

            Raise_ListeDocuments_Actualisee();
        }

        #endregion

        #region PROPRIÉTÉS

        /// <summary>
        /// Le Type de Cube actuellement en charge
        /// </summary>
        public eTypeCube Contexte_TypeCube
        {
            get { return _oTypeCube; }
            set { _oTypeCube = value; }
        }

        /// <summary>
        /// Le Nom du modèle Actif.  La valeur doit correspondre à mcub_model.name
        /// Le Nom est différent de MCUB.Caption
        /// </summary>
        public string Contexte_NomCube
        {
            get { return _NomCube; }
            set { _NomCube = value; }
        }

        /// <summary>
        /// La source de données du document en cours d'affichage dans le détail
        /// </summary>
        public dsXmldoc0 ds_DetailDoc
        {
            get { return _ds_DetailDoc; }
            set { _ds_DetailDoc = value; }
        }

        /// <summary>
        /// La source de données de la liste des documents en cours d'affichage dans le détail
        /// </summary>
        public dsXmldoc0 ds_ListDetailDoc
        {
            get { return _ds_ListDetailDoc; }
            set { _ds_ListDetailDoc = value; }
        }

        /// <summary>
        /// La ligne de données du document en cours d'affichage dans le détail
        /// </summary>
        public dsXmldoc0.crmd_xmldocRow row_DetailDoc
        {
            get { return _row_DetailDoc; }
            set { _row_DetailDoc = value; }
        }

        /// <summary>
        /// Le mémo du filtre de type de cube
        /// </summary>
        public Dictionary<eTypeCube, string> dic_memo_filtre
        {
            get { return _dic_memo_filtre; }
            set { _dic_memo_filtre = value; }
        }

        /// <summary>
        /// Contient l'Id du DOCUMENT
        /// </summary>
        public int id_enreg_Ouvert
        {
            get { return _id_enreg_Ouvert; }
            set { _id_enreg_Ouvert = value; }
        }

        /// <summary>
        /// Indique si l'on peut accéder à la fenêtre Synchro des cubes
        /// </summary>
        public bool Acces_Synchro_Cubes
        {
            get { return _Acces_Synchro_Cubes; }
            set { SetProperty(ref _Acces_Synchro_Cubes, value); }
        }

        /// <summary>
        /// Indique si l'on doit afficher la vue facile d'accès. Commute
        /// la vue entre les deux ou on trouve certains contrôles supplémentaires.
        /// </summary>
        public bool Switch_vue_cubes
        {
            get { return _Switch_vue_cubes; }
            set
            {
                // Les modèles listés dépendent de la vue (cubes ou listes) : relus au changement
                if (SetProperty(ref _Switch_vue_cubes, value) && Model_est_Charge)
                    Action_Charger_Liste_Modeles((int)Contexte_TypeCube);
            }
        }

        /// <summary>
        /// Le string à chercher. vide = rien.
        /// </summary>
        public string txt_rechercher
        {
            get { return _txt_rechercher; }
            set { SetProperty(ref _txt_rechercher, value); }
        }

        /// <summary>
        /// Case à cocher: seulement favoris
        /// </summary>
        public bool chk_favoris
        {
            get { return _chk_favoris; }
            set { SetProperty(ref _chk_favoris, value); }
        }

        /// <summary>
        /// Case à cocher: seulement ceux récemment accédés
        /// </summary>
        public bool chk_recents
        {
            get { return _chk_recents; }
            set { SetProperty(ref _chk_recents, value); }
        }

        /// <summary>
        /// Case à cocher: seulement ceux nouveaux (pas encore accédés)
        /// </summary>
        public bool chk_nouveaux
        {
            get { return _chk_nouveaux; }
            set { SetProperty(ref _chk_nouveaux, value); }
        }

        /// <summary>
        /// Permet de Désactiver la multi-sélection
        /// </summary>
        public bool DisableMultiSelection
        {
            set { SetProperty(ref _DisableMultiSelection, value); }
            get { return _DisableMultiSelection; }
        }

        #endregion

        #region EVENEMENTS

        /// <summary>
        /// Evenement du VM vers les vues, indique que l'initialisation du ViewModel est terminée.
        /// </summary>
        public event EventHandler ViewModel_Initialized;

        /// <summary>
        /// Permet d'envoyer un évenement quand le traitement du ViewModel est terminé.
        /// </summary>
        /// <param name="e"></param>
        protected void Raise_ViewModel_Initialized(EventArgs e)
        {
            if (ViewModel_Initialized == null)
                return;
            ViewModel_Initialized(this, e);
        }

        /// <summary>
        /// Active la vue facile d'accès.
        /// </summary>
        void Activer_Switch_vue_cubes(object sender, EventArgs e)
        {
            Switch_vue_cubes = true;
        }

        #endregion

        #region CHARGEMENT DE DONNÉES

        /// <summary>
        /// L'ICommand pour demander le chargement de la liste des modèles, selon le filtres actifs.
        /// </summary>
        public ICommand cmd_Charger_Liste_Modeles
        {
            get
            {
                if (_cmd_Charger_Liste_Modeles == null)
                    _cmd_Charger_Liste_Modeles = new RelayCommand(Executer_Charger_Liste_Modeles);

                return _cmd_Charger_Liste_Modeles;
            }

        }

        /// <summary>
        /// Exécution de la commande : recharge la liste du type de CUBE actuellement en charge.
        /// </summary>
        void Executer_Charger_Liste_Modeles(object p_param)
        {
            Action_Charger_Liste_Modeles((int)Contexte_TypeCube);
        }

        /// <summary>
        /// Permet de charger la source de données avec les documents de type CUBE qui
        /// satisfassent la condition du type de CUBE fourni en paramètre.
        /// </summary>
        public void Action_Charger_Liste_Modeles(int p_id_TypeCube)
        {
            // Avertir la vue que la liste va être actualisée
            Raise_ListeDocuments_Actualisation();

            // Initialisation
            var dv = _dv_ListeDoc;
            DataTable prevDataTable = null;
            dv.Table = prevDataTable;

            bool vue_facile_acces = Switch_vue_cubes;

            // Ouvrir une référence au AppLayer pour les documents
            // Le type de document doit correspondre au type du modèle ouvert.
            // Documents CUBE de gestion de cubes
            if (vue_facile_acces)
            {
                _oAppLayerXmlDoc = new claAppXmldoc(_oBag, eDomaineDoc.dmd_ModeleCUBE, (byte)p_id_TypeCube);
            }
            else
            {
                // Documents CUBE de gestion
                _oAppLayerXmlDoc = new claAppXmldoc(_oBag, eDomaineDoc.dmd_CUBESGEST, (byte)p_id_TypeCube);
            }            

            // Afficher le nom du Modèle CUBE
            var row_cub = claAppCubeProvider.dt_CubeInfoLicence.FindByTypeCube((short)p_id_TypeCube);
            if (row_cub == null)
            {
                _oBaseCliente.Ajouter_Info_Journal("No pude obtener el modelo. TypeCube = " + p_id_TypeCube.ToString());

                Contexte_TypeCube = (eTypeCube)p_id_TypeCube;
                Contexte_NomCube = "";
                Titre_Liste = "";
                _ds_ListeDoc = new dsListeDoc();
                dv.Table = _ds_ListeDoc.Tables[_ds_ListeDoc.dtDoc.TableName];
                Raise_ListeDocuments_Actualisee();
                Model_est_Charge = true;

                return;
            }
            Contexte_TypeCube = (eTypeCube)p_id_TypeCube;
            Contexte_NomCube = row_cub.NomCube;

            // Afficher le titre CUBE
            Titre_Liste = _oBag.Local.GetText(Asy.IdRes, "vmListeModCub_2", "Liste:") + " " + row_cub.NomCube;

            // Remplir la source de données de documents
            _ds_ListeDoc = _oAppLayerXmlDoc.Fill_Liste_Documents();
            dv.Table = _ds_ListeDoc.Tables[_ds_ListeDoc.dtDoc.TableName];

            // Enregistrer le CUBE auquel l'utilisateur accède
            _oBaseCliente.UserBaseSettings.Page_Selection[ePage.LIST_MODCUBES] = p_id_TypeCube;

            // Permissions d'accès
            Action_Appliquer_Filtre_Liste_Docs();

            Raise_ListeDocuments_Actualisee();

            Model_est_Charge = true;
        }        

        #endregion

        #region DÉTAIL UN DOCUMENT CUBE

        /// <summary>
        /// Charger le document désiré dans la source de données DS_DetailDoc.
        /// 
        /// Le document à charger : p_Id_Xmldoc
        /// Retourne : TRUE : succès.  FALSE :  Echec (un message est émis pour l'utilisateur)
        /// </summary>
        public bool Action_Charger_Document(int p_Id_Xmldoc)
        {
            row_DetailDoc = null;

            if (!_oAppLayerXmlDoc.Fill_Detail_Document(ds_DetailDoc, p_Id_Xmldoc))
            {
                MessageBoxResult response = MessageBox_Show_Error(_oAppLayerXmlDoc.ErrorMsg, "");
                return false;
            }

            if (ds_DetailDoc.crmd_xmldoc.Rows.Count == 0)
            {
                MessageBox_Show_Error("No pude obtener el documento CUBE escogido.", "");
                return false;
            }

            row_DetailDoc = ds_DetailDoc.crmd_xmldoc[0];

            return true;
        }

        /// <summary>
        /// Charger les documents désirés dans la source de données DS_ListDetailDoc.
        /// 
        /// Les document à charger : listIdXmlDoc
        /// Retourne : TRUE : succès.  FALSE :  Echec (un message est émis pour l'utilisateur)
        /// </summary>
        public bool Action_Charger_List_Docs(List<int> p_listIdXmlDoc)
        {
            if (!_oAppLayerXmlDoc.Fill_Detail_Documents(_ds_ListDetailDoc, p_listIdXmlDoc))
            {
                MessageBoxResult response = MessageBox_Show_Error(_oAppLayerXmlDoc.ErrorMsg, "");
                return false;
            }

            if (_ds_ListDetailDoc.crmd_xmldoc.Rows.Count == 0)
            {
                MessageBox_Show_Error("No pude obtener el documento CUBE escogido.", "");
                return false;
            }
            return true;
        }

        /// <summary>
        /// Met à jour les informations de partage du document en cours d'affichage
        /// Note:  Le document chargé doit déjà être dans la source de données et il est
        /// indépendant de la ligne active dans la liste.
        /// </summary>
        public bool Action_MAJ_Partage(eNiveauPartageDoc p_niveau_part, List<Tuple<short, int>> p_list_users_partage)
        {
            row_DetailDoc.niveau_part = (byte)p_niveau_part;

            _oAppLayerXmlDoc.Update_Datatable_Detail_Partage(ds_DetailDoc, p_list_users_partage);

            // Mise à jour
            btn_Modifier_Document();

            // mettre à jour la liste row dans le vue
            Action_Recharger_Liste();

            return true;
        }

        /// <summary>
        /// Met à jour les informations de partage des documents chargés dans DS_ListDetailDoc
        /// Note:  Les documents chargés doivent déjà être dans la source de données et ils sont
        /// indépendants de la ligne active dans la liste.
        /// </summary>
        public bool Action_MAJ_Partage_List_Docs(eNiveauPartageDoc p_niveau_part, List<Tuple<short, int>> p_list_users_partage)
        {
            for (int i = 0; i < ds_ListDetailDoc.crmd_xmldoc.Count; i++)
            {
                dsXmldoc0.crmd_xmldocRow row_DetailDoc = ds_ListDetailDoc.crmd_xmldoc.Rows[i] as dsXmldoc0.crmd_xmldocRow;
                if (row_DetailDoc != null)
                {
                    row_DetailDoc.niveau_part = (byte)p_niveau_part;
                }
            }

            _oAppLayerXmlDoc.Update_Datatable_List_Detail_Partage(ds_ListDetailDoc, p_list_users_partage);

            // Mise à jour
            btn_Modifier_Documents_List();

            // mettre à jour la liste row dans le vue
            Action_Recharger_Liste();

            return true;
        }

        /// <summary>
        /// Exécute les procédures requises par le serveur pour DUPLIQUER le
        /// document qui se trouve actuellement dans la source de données DS_DetailDoc
        /// </summary>
        public override void Action_Dupliquer_Document()
        {
            if (row_DetailDoc == null)
                return;

            // Préparer le document pour Duplication
            row_DetailDoc.Change_status_to_Added();

            // Je suis propriétaire de ce nouveau document
            row_DetailDoc.id_user_prop = _oBag.UserInfo.Id_User;

            // En duplication, ce document est privé en premier
            row_DetailDoc.niveau_part = (byte)eNiveauPartageDoc.prt_Prive;

            // Supprimer les informations de PARTAGES
            ds_DetailDoc.crmd_xmldoc_part.Clear();

            // Nouveau libellé
            row_DetailDoc.lib_xmldoc += " " + _oLocal.GetText(Asy.IdRes, "vmListeModCub_1", "Copie") + " ";

            if (!Saisir_Nouveau_Libelle(
                  _oLocal.GetText(Asy.IdRes, "AddNewWinLibMod27", "Nouveau libellé")))
            {
                return;
            }

            // Effectuer la mise à jour
            btn_Ajouter_Document();

            // Recharger
            Action_Recharger_Liste();
        }

        /// <summary>
        /// Renommer le document en cours d'affichage, en chargeant le document en DS_DetailDoc.
        /// </summary>
        /// <param name="p_id_doc"></param>
        public void Action_Renommer_Document(int p_id_doc)
        {
            // Charger le document dans la source de données
            if (!Action_Charger_Document(p_id_doc))
                return;

            // Vérifier si j'ai la permission de modifier
            if (!Peut_modifier_document())
            {
                string lib = _ds_ListeDoc.dtDoc.GetLibelle(p_id_doc);
                MessageBox_Show(_oLocal.GetText(Asy.IdRes, "ActTransDet107", "No tienes permiso para modificar el documento \"@LIBELLE@\"", new string[] { lib }), "");
                return;
            }

            // Nouveau libellé
            if (!Saisir_Nouveau_Libelle(
                  _oLocal.GetText(Asy.IdRes, "AddNewWinLibMod26", "Renombrar documento")))
            {
                return;
            }

            // Mise à jour
            btn_Modifier_Document();

            // Recharger
            Action_Recharger_Liste();
        }

        /// <summary>
        /// Supprimer les documents sélectionnés
        /// </summary>
        /// <param name="p_liste_id_doc"></param>
        public void Action_Supprimer_Documents(List<int> p_liste_id_doc)
        {
            string msg2 = _oLocal.GetText(Asy.IdRes, "ActTrans35", "Confirmar la eliminación");
            string msg1, lib;

            // Vérifier si j'ai la permission de modifier
            foreach (var id_doc in p_liste_id_doc)
            {
                if (!Action_Charger_Document(id_doc))
                    return;
                if (!Peut_modifier_document())
                {
                    lib = _ds_ListeDoc.dtDoc.GetLibelle(id_doc);
                    MessageBox_Show(_oLocal.GetText(Asy.IdRes, "comm2", "No tienes permiso para eliminar el documento @LIB@", new string[] { lib }), "");
                    return;
                }
            }

            msg2 = _oLocal.GetText(Asy.IdRes, "miscTous1", "Todos los documentos seleccionados");

            if (p_liste_id_doc.Count == 0)
                return;
            else if (p_liste_id_doc.Count == 1)
            {
                lib = _ds_ListeDoc.dtDoc.GetLibelle(p_liste_id_doc[0]);
                msg1 = _oLocal.GetText(Asy.IdRes, "miscTous2", "Eliminar el documento \"@LIB@\"", new string[] { lib });
            }
            else
            {
                msg1 = _oLocal.GetText(Asy.IdRes, "messtrans21", "Eliminar @NB@ documentos", new string[] { p_liste_id_doc.Count.ToString() });
            }

            StringTools.ConcatNewLine(ref msg1, _oLocal.GetText(Asy.IdRes, "AppLUserGr2", "Deseas continuar?"));

            if (MessageBox_Show(msg1, msg2, MessageBoxImage.Question, MessageBoxButton.YesNo, MessageBoxResult.No) == MessageBoxResult.No)
                return;

            // Supprimer les documents sélectionnés
            int compteurs = 0;
            foreach (var id_doc in p_liste_id_doc)
            {
                if (!_oAppLayerXmlDoc.Remove_Document(id_doc))
                {
                    msg1 = _oLocal.GetText(Asy.IdRes, "miscMess6", "Error eliminando modelo.") + " Modelo: " + id_doc.ToString() + ". " + _oAppLayerXmlDoc.ErrorMsg;
                    MessageBox_Show_Error(msg1, msg2);
                    continue;
                }

                compteurs++;
            }

            // Recharger
            if (compteurs > 0)
            {
                Action_Recharger_Liste();
            }
        }

        #endregion

        #region PERMISSIONS D'UTILISATION

        /// <summary>
        /// Est-ce que le document en cours de sélection dans la source de données detail est modifiable
        /// par l'utilisateur actif?
        /// </summary>
        public override void Action_Charger_Liste_Documents()
        {
            Action_Charger_Liste_Modeles((int)Contexte_TypeCube);
        }

        /// <summary>Demande un nouveau libellé pour le document en cours (vide ou abandon : false).</summary>
        private bool Saisir_Nouveau_Libelle(string p_Titre)
        {
            object v_Reponse;
            if (!InputBox_Show(p_Titre, p_Titre, "", row_DetailDoc.lib_xmldoc, out v_Reponse))
                return false;
            string v_Libelle = Convert.ToString(v_Reponse).Trim();
            if (v_Libelle.Length == 0)
                return false;
            row_DetailDoc.lib_xmldoc = v_Libelle;
            return true;
        }

        public bool Peut_modifier_document()
        {
            if (row_DetailDoc == null)
                return false;

            if (!_oAppLayerXmlDoc.Peut_modifier_document(row_DetailDoc.id_user_prop, (eNiveauPartageDoc)row_DetailDoc.niveau_part_enum))
                return false;

            // Lors que l'on est dans l'écran de gestion des cubes, celui-ci est
            // suffisant pour modifier le document. Sinon il faut
            // avoir la licence de modification des modèles.
            return _Id_Page == ePage.GESTION_CUBES || _oBag.UserInfo.Modification_CUBE_Autorisee;
        }

        /// <summary>
        /// Indique si tous les documents de la liste ds_ListDetailDoc sont modifiables
        /// en fonction de l'utilisateur propriétaire, du niveau de partage et
        /// du paramètre UserInfo.Modification_CUBE_Autorisee
        /// </summary>
        /// <returns></returns>
        public bool Peut_modifier_les_documents()
        {
            if (ds_ListDetailDoc == null)
                return false;

            for (int i = 0; i < ds_ListDetailDoc.crmd_xmldoc.Count; i++)
            {
                dsXmldoc0.crmd_xmldocRow CrmRow = ds_ListDetailDoc.crmd_xmldoc.Rows[i]
                    as dsXmldoc0.crmd_xmldocRow;

                if (CrmRow != null)
                {
                    if (_oAppLayerXmlDoc.Peut_modifier_document(CrmRow.id_user_prop,
                        (eNiveauPartageDoc)CrmRow.niveau_part_enum) == false)
                    {
                        return false;
                    }

                    if (_Id_Page != ePage.GESTION_CUBES
                        && _oBag.UserInfo.Modification_CUBE_Autorisee == false)
                    {
                        return false;
                    }
                }
            }

            return true;
        }

        #endregion

        #region HELPERS

        /// <summary>
        /// Ajouter le document à ds_DetailDoc dans la base de données.
        /// </summary>
        void btn_Ajouter_Document()
        {
            if (ds_DetailDoc == null)
                return;

            if (_oAppLayerXmlDoc.Add_Detail_Document(ds_DetailDoc) == false)
            {
                MessageBox_Show_Error(
                    _oLocal.GetText(Asy.IdRes, "ActTrans41", "Error añadiendo el documento")
                     + "\r\n\r\n" + _oAppLayerXmlDoc.ErrorMsg,
                    _oLocal.GetText(Asy.IdRes, "ActTrans38", "Error"));
            }
        }

        /// <summary>
        /// Modifier le document en cours de sélection dans la liste.
        /// </summary>
        void btn_Modifier_Document()
        {
            if (ds_DetailDoc == null)
                return;

            if (_oAppLayerXmlDoc.Update_Detail_Document(ds_DetailDoc) == false)
            {
                MessageBox_Show_Error(
                    _oLocal.GetText(Asy.IdRes, "ActTrans46", "Error actualizando el documento")
                     + "\r\n\r\n" + _oAppLayerXmlDoc.ErrorMsg,
                    _oLocal.GetText(Asy.IdRes, "ActTrans38", "Error"));
            }
        }

        /// <summary>
        /// Modifier les documents dans la liste
        /// </summary>
        void btn_Modifier_Documents_List()
        {
            if (ds_ListDetailDoc == null)
                return;

            if (_oAppLayerXmlDoc.Update_List_Detail_Document(ds_ListDetailDoc) == false)
            {
                MessageBox_Show_Error(
                    _oLocal.GetText(Asy.IdRes, "ActTrans32", "Error actualizando los documentos")
                     + "\r\n\r\n" + _oAppLayerXmlDoc.ErrorMsg,
                    _oLocal.GetText(Asy.IdRes, "ActTrans38", "Error"));
            }
        }

        #endregion

        #region GESTION DES FILTRES

        /// <summary>
        /// Met à jour les permissions de modification des modèles et d'accès
        /// à la synchronisation des CUBES.
        /// </summary>
        void Action_Appliquer_Filtre_Liste_Docs()
        {
            Modification_est_autorisee = _oBag.UserInfo.Modification_CUBE_Autorisee;

            Acces_Synchro_Cubes = false;

            // Option de consolidation du serveur dans le registre
            bool isConsoMarcheActivee = _oBaseCliente.Registry_Srv_Option_Consolidation;
            if (!isConsoMarcheActivee)
            {
                Acces_Synchro_Cubes = true;
                return;
            }

            // Sinon seulement si l'environnement est le serveur
            if (_oBag.UserInfo.Id_Env == 1)
            {
                Acces_Synchro_Cubes = true;
            }
        }

        #endregion

        #region MESSENGER : Changement d'inscription

        /// <summary>
        /// Permet d'abonner ce ViewModel au messenger pour les événements
        /// de changement de sélection.
        /// </summary>
        public void Messenger_Abonner_ModelesCubes()
        {
            Messenger.Default.Register<claMessengerSelection>(this,
                Messenger_Raffraichir_Ligne_Liste,
                eMessengerContext.SelectionFUSE);
            Messenger.Default.Register<claMessengerSelection>(this,
                Messenger_Raffraichir_Ligne_Liste,
                eMessengerContext.Selection_Planning);
        }

        /// <summary>
        /// Permet de raffraichir une ligne de la liste visualisée si
        /// l'enregistrement visé par la notification correspond à celui-ci.
        /// </summary>
        /// <param name="p_Selection"></param>
        public void Messenger_Raffraichir_Ligne_Liste(claMessengerSelection p_Selection)
        {
            // On sort si la notification ne représente pas un sujet que l'on connait ici
            if (p_Selection.Id_Table != eSchemaTable.mcub_model)
                return;

            // On sort si la notification concerne un type de CUBE différent de celui-ci.
            if (p_Selection.TypeCube != Contexte_TypeCube)
                return;

            if (p_Selection.FirstItem != null)
            {
                id_enreg_Ouvert = p_Selection.FirstItem.Id;
            }

            // Effectuer un rechargement de la liste
            Action_Recharger_Liste();
        }
        #endregion
    }
}
