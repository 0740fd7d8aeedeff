/*
 * Runs the list of ad-format documents: it sets the page identity and app-layer helpers on first
 * display, loads a stored document's serialized settings into the model and back, and hands
 * configuration, sorting and layout to a paired configuration view model that shares the same
 * model config. A document is read through Model_Heritage_Charger after a new Model is created by
 * the new or open actions, and written back through Model_Heritage_Decharger. Leaving the
 * configuration view compares the config against a snapshot taken on entry to decide whether the
 * list is reloaded.
 */
using ReflexClient.Common;
using CalreVo.Kernel;

namespace ReflexClient.ViewModels
{
	public class VM_ListeAnnonces : VM_ListeDonneesBase
	{

		private Common.claXMLListeParamAnnonces _oListeParam;

		/// <summary>
		/// The configuration sub view model is built here, before Initialiser runs, because
		/// Charger_vue reads its Vue_est_active on every call.
		/// </summary>
		public VM_ListeAnnonces(claBag p_oBag, ReflexClient.AppLayer.ClaAppLayer p_oBaseCliente) : base(p_oBag, p_oBaseCliente, ePage.ID_PAGE_LISTE_ANNONCES, eSchemaTable.ANNONCE)
		{
            _SubVM_Config = new VM_ListeAnnoncesConfig(_oBag, p_oBaseCliente, this);

			_Nom_colonne_Soundex = "objet2";
            _Titre_Domaine_Liste = _oLocal.GetText(Asy.IdRes, "Titre_Liste_Annonces", "docs annonces");

			_Lib_Watermark_Recherche = _oLocal.GetText(Asy.IdRes, "Watermark_Recherche_Annonce", "Rechercher annonce");

		}

		

        /// <summary>
        /// Acts only when both this view and the configuration view are active. The first call only
        /// initializes and returns without showing anything, and later calls redisplay only once
        /// the model and the list are both loaded.
        /// </summary>
        public override void Charger_vue()
		{
            if (_Vue_est_active && _SubVM_Config.Vue_est_active)
			{
                if (!_ViewModel_est_Initialise)
                {
                    Initialiser();
                    return;
                }



                if (Model_est_Charge && _Liste_est_chargee)
                { Liste_Reafficher(); }
            }


		}
		protected override void Initialiser()
		{

            // The base setup runs first, and the page fields and app-layer objects are then set
            // over it.
            base.Initialiser();

            _Entrepot = ePage.ID_ENTREPOT_ANNONCES;
            _Titre_Page = _oLocal.GetText(Asy.IdRes, "Title_Liste_Annonces", "Liste des docs (au format annonces)");
            _Domaine_Doc = eDomaineDoc.DOC_AU_FORMAT_FLUX;
            _Priorite_Page = 45;
            _Regroupement_Page = 22;
            _Id_Page = ePage.ID_PAGE_LISTE_ANNONCES;
            _App_Doc = new ReflexClient.AppLayer.claAppXmldoc(_oBag, _Domaine_Doc, (byte)_Id_Page);
			
			
            _App_ListeParam = new ReflexClient.AppLayer.claAppListeParamAnnonces(_oBag, _oBaseCliente);
            // Initialiser must run on the parameter app layer before Get_table_Groupes reads the
            // group table from it.
            _App_ListeParam.Initialiser();


            _dt_Groupe = _App_ListeParam.Get_table_Groupes();
			


			
            _iAppListeParam = new ReflexClient.AppLayer.claAppAnnonce(_oBag);






            _ViewModel_est_Initialise = true;
            Raise_ViewModel_Initialise(new System.EventArgs());



		}

        /// <summary>
        /// The base and configuration views are ended first, and the current document is then
        /// saved.
        /// </summary>
        public override void Terminer()
		{
			base.Terminer();

            _SubVM_Config.Terminer();

			Action_Enregistrer_Document(true);

		}
		#region Flags

        public override bool Configuration_est_Modifiee
        {
            get { return Model.Config.HasChanges(); }
        }
		

		
		#endregion


        #region Objects du ViewModel




		
		/// <summary>
		/// Model
		/// </summary>

        public Models.modelListeAnnonces Model
		{
            get
            {
                return (Models.modelListeAnnonces)_Model;
            }
            set
            {
                SetProperty(ref _Model, value);
            }
		}


		private VM_ListeAnnoncesConfig _SubVM_Config;
		public VM_ListeAnnoncesConfig SubVM_Config
		{
			get
			{
				return _SubVM_Config; 
			}
			set 
			{ 
				SetProperty(ref _SubVM_Config, value); 
			}
		}


        #endregion


		# region Actions du ViewModel



			

        /// <summary>
        /// Returns false when the pending input cannot be saved or the new document cannot be
        /// created. The list-changed event is raised right after a save that reached the database,
        /// before the fresh model replaces the old one.
        /// </summary>
        public override bool Action_Nouveau_Document()
        {
            if (Saisie_Enregistrer(true))
            {


                // sauvegarde OK ou non necessaire
                if (_flag_Sauvegarde_Base_effectuee)
                {
                        Raise_ListeDocuments_Modifiee(false);
                }


                Model = new Models.modelListeAnnonces();
                // The configuration view must share the new model's Config, or it would keep
                // editing the previous document's settings.
                _SubVM_Config.Model = Model.Config;



                if (Document_Nouveau())
                {
                    _SubVM_Config.Agencer_vue();
                    return true;
                }

                return false;
            }

            return false;
        }

        #endregion
        /// <summary>
        /// Same steps as a new document, except the list-changed event is raised only after the
        /// document has actually opened.
        /// </summary>
        public override bool Action_Ouvrir_Document(int p_Id_Xmldoc)
        {
            if (Saisie_Enregistrer(true))
            {



                Model = new Models.modelListeAnnonces();
                _SubVM_Config.Model = Model.Config;

                


                if (Document_Ouvrir(p_Id_Xmldoc))
                {
                    if (_flag_Sauvegarde_Base_effectuee)
                    {
                        Raise_ListeDocuments_Modifiee(false);
                    }


                    _SubVM_Config.Agencer_vue();
                    return true;
                }
                return false;
            }

            return false;
        }



		# region Config


        /// <summary>
        /// On entering the configuration view the current config values are kept as a snapshot. On
        /// leaving, the filters are reset and the config is written back, and the list is reloaded
        /// only when the config differs from that snapshot.
        /// </summary>
        public override void Action_Basculer_Vue_Config(bool p_voir_config)
        {
            if (p_voir_config)
            {
                _OriginalValues_Config = Model.Config.GetActualValues();
            }
            else
            {
                Model_Initialiser_Filtres_Selection();
                _SubVM_Config.Model_Decharger();

                if (Model.Config.HasChanges(_OriginalValues_Config))
                {
                    Action_Recharger_Liste();
                }
            }
        }





        public override Common.claXMLListeParamRoot Creer_Document_Debug()
        {
            return new claXMLListeParamAnnonces();
        }
		

		#endregion





        protected override void Model_Heritage_Charger()
        {

            // A blank serial yields fresh parameters from the app layer. A serial that fails to
            // deserialize yields empty defaults and an error message instead of an exception.
            if (string.IsNullOrWhiteSpace(row_DetailDoc.serial))
            {
                _oListeParam = (Common.claXMLListeParamAnnonces)_App_ListeParam.Get_New_ListeParam();
            }
            else
            {
    
				claXmlStream oStream = new claXmlStream();
				object monxml = new Common.claXMLListeParamAnnonces();
				try
                {
					oStream.Deserialiser(row_DetailDoc.serial, ref monxml);
                    _oListeParam = (Common.claXMLListeParamAnnonces)monxml;
                }
                catch (System.Exception ex)
                {
                    _oListeParam = new Common.claXMLListeParamAnnonces();
                    MessageBox_Show_Error(ex.Message, "Erreur de lecture du doc");
                }
            }

            Model_Charger_elements_commun(Model.Config, _oListeParam);
			
            
            #region Flags

            Model.Config.chk_init_nouveaux = _oListeParam.Initialisation.chk_nouveaux;
            Model.Config.chk_init_recents = _oListeParam.Initialisation.chk_recents;
            // The second initial filter is reset to false on each load, whatever the document
            // stored.
            Model.Config.chk_init_filtre2 = false;
            Model.Config.chk_passe = _oListeParam.Selection.chk_passe;
            Model.Config.chk_init_filtre1 = _oListeParam.Initialisation.chk_mes;
           
            // Cancelled records are kept from the document only for users allowed to see them; for
            // other users the flag is always loaded as false.
            if (_oBag.UserInfo.Voir_Enregistrements_Annules)
            {
                Model.Config.chk_annules = _oListeParam.Selection.chk_annules;
            }
            else
            {
                Model.Config.chk_annules = false;
            }
            Model.Config.activer_filtre_avance = _oListeParam.Selection.activerfiltreavance;
            Model.Config.filtre_avance = _oListeParam.Selection.filtreavance;


            #endregion
            
            


            _SubVM_Config.Model_Charger();

            // The snapshot and AcceptChanges make the values just loaded the baseline, so
            // HasChanges reports only later edits.
            _OriginalValues_Config = Model.Config.GetActualValues();

            Model.AcceptChanges();
		}
        protected override void Model_Heritage_Decharger()
        {
            // The column request is raised first, before the column fields are read from
            // dt_ChampRef further down.
            Raise_Demande_Liste_Colonnes(new System.EventArgs());

            _SubVM_Config.Model_Decharger();

            // The parameter header and the document row are both stamped with version 4 on every
            // save.
            _oListeParam.Header.Version = 4;


            #region Flags

            _oListeParam.Initialisation.chk_mes = Model.Config.chk_init_filtre1;
            _oListeParam.Initialisation.chk_mes_societes = Model.Config.chk_init_filtre2;
            _oListeParam.Initialisation.chk_recents = Model.Config.chk_init_recents;
            _oListeParam.Initialisation.chk_nouveaux = Model.Config.chk_init_nouveaux;
            _oListeParam.Selection.chk_passe = Model.Config.chk_passe;
			

            #endregion




			_oListeParam.Selection.chk_annules = Model.Config.chk_annules;
			_oListeParam.Selection.activerfiltreavance = Model.Config.activer_filtre_avance;
            _oListeParam.Selection.filtreavance = Model.Config.filtre_avance;


            // Si nouvelles colonnes ajoutées ou retirées :
            //  Récupère le tableau des champs
            _Colonnes_sont_Modifiees = _App_ListeParam.Liste_Recuperer_Champs(dt_ChampRef, _oListeParam.Tableau_Champs);

            Model_Decharger_elements_commun(Model.Config, _oListeParam);

            claXmlStream oStream = new claXmlStream();
            row_DetailDoc.serial = oStream.Serialiser_brut(_oListeParam);


            // upgrade vers version
            row_DetailDoc.version = 4;


            // Enregistrer les personnes avec droits sur le doc
            _App_Doc.Update_Datatable_Detail_Partage(_ds_DetailDoc, Model.list_users_partage);

		}
        /// <summary>
        /// Every stored version is accepted.
        /// </summary>
        protected override bool Model_Controler_version()
        {
            return true;
        }



        public override Common.ConvXmldocRoot Get_New_Convertisseur_XmlDoc()
		{
			return new Common.ConvXmldocListeAnnonces(dt_ChampRef);
		}
		

        #region SQL


        /// <summary>
        /// Returns an empty string when the first filter is unchecked. Only the first flag adds a
        /// clause here.
        /// </summary>
        public override string Construire_Filtre_Specifique(bool p_filtre1_IsChecked, bool p_filtre2_IsChecked)
        {
            string strSQLpriv = string.Empty;

            if (p_filtre1_IsChecked)
            {
                SqlTools.addAnd(ref strSQLpriv, " tb_BaseComm.pvt2=2 ");
            }

            return strSQLpriv;
        }

        public override string Construire_SQL_Tri()
        {
            return _SubVM_Config.Construire_SQL_Tri();
        }
			  

		# endregion



        public override void Agencer_vue_Config()
        {
            _SubVM_Config.Agencer_vue();
        }
    }
}
