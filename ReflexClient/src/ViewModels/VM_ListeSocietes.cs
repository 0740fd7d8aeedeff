using System;

namespace ReflexClient.ViewModels
{
	/// <summary>
	/// VM_ListeSocietes amène des fonctions propres à la gestion de la liste des SOCIETES.
	/// </summary>
	public class VM_ListeSocietes : VM_ListeDonneesBase
	{
		private ReflexClient.Common.claXMLListeParamSocietes _Param_Actif;
		private VM_ListeSocietesConfig _vm_Config;

		/// <summary>
		/// Constructeur du ViewModel VM_ListeSocietes qui amène les actions et les fonctions.
		/// </summary>
		public VM_ListeSocietes(ReflexClient.Common.claBag p_oBag, ReflexClient.AppLayer.ClaAppLayer p_oBaseCliente)
			: base(p_oBag, p_oBaseCliente, global::ePage.ListeSocietes, global::eSchemaTable.listesocietes)
		{
			this._vm_Config = new VM_ListeSocietesConfig(this._oBag, p_oBaseCliente, this);

			this._Nom_colonne_Soundex = "";
			this._Titre_Domaine_Liste = this._oLocal.GetText(Asy.IdRes, "", "", System.Array.Empty<string>());
			this._Lib_Watermark_Recherche = this._oLocal.GetText(Asy.IdRes, "", "", System.Array.Empty<string>());
		}

		#region Properties


		#endregion



		/// <summary>
		/// Fonction permettant de recharger juste les colonnes calculées de la vue
		/// On vérifie si les paramétrages sont différents de la dernière fois
		/// </summary>
		public override void Charger_vue()
		{
			//On vérifie si initialisation nécessaire ou pas.
			if (!this._Vue_est_active)
				return;

			if (!this._vm_Config.Vue_est_active)
				return;

			if (this._Vue_est_active && !this._ViewModel_est_Initialise) // VM en cours d'initialisation
			{
				this.Initialiser();
			}
			else if (this._Vue_est_active && this.Model_est_Charge && this._Liste_est_chargee)  // Modèle NON vide et contenant des données
			{
				this.Liste_Reafficher();
			}
		}


		/// <summary>
		/// L'initialisation comprend le chargement des classes asynchrones synchronisées
		/// </summary>
		protected override void Initialiser()
		{
			base.Initialiser();

			this._App_Doc = new ReflexClient.AppLayer.claAppXmldoc(this._oBag, global::eDomaineDoc.module,
																											this.int_cId_Page);
			this._iAppListeParam = new ReflexClient.AppLayer.claAppSociete(this._oBag);
			
			this._App_ListeParam = new ReflexClient.AppLayer.claAppListeParamSocietes(this._oBag, this._oBaseCliente);

			this._dt_Groupe = this._App_ListeParam.Get_table_Groupes();

			this._ViewModel_est_Initialise = true;

			Raise_ViewModel_Initialise(new EventArgs());

			this._App_ListeParam.Initialiser();

			this._App_ListeParam.Desactiver_champs_hors_groupe(this._App_ListeParam.dsListeConfig.dtListeChamp, this._dt_Groupe);
		}

		/// <summary>
		/// Fonction de terminaision du viewmodel
		/// </summary>
		public override void Terminer()
		{
			base.Terminer();

			this._vm_Config.Terminer();
			Action_Enregistrer_Document(true);
		}

		#region Configuration

		#region VueConfiguration

		#endregion

		#region BoolConfig

		public override bool Configuration_est_Modifiee
		{
			get
			{
				return this.Model.Config.HasChanges();
			}
		}

		#endregion

		#region Model

		public ReflexClient.Models.modelListeSocietes Model
		{
			get
			{
				return (ReflexClient.Models.modelListeSocietes)this._Model;
			}
			set
			{
				base.SetProperty<ReflexClient.Models.modelListeBase>(ref this._Model, value, "Model");
			}
		}

		public VM_ListeSocietesConfig SubVM_Config
		{
			get
			{
				return this._vm_Config;
			}
			set
			{
				base.SetProperty<VM_ListeSocietesConfig>(ref this._vm_Config, value, "SubVM_Config");
			}
		}

		#endregion

		#endregion


		#region Action des document



		#endregion


		#region Action coté client

		// Gestion des documents
		// ---------------------

		/*
		/// <summary>
		/// Cette action est propre à chaque viewmodel
		/// </summary>
		/// <returns>
		/// True : On a traité la demande
		/// False : On n'a rien fait
		/// </returns>
		*/
		public override bool Action_Nouveau_Document()
		{
			if (!this.Saisie_Enregistrer(true))
				return false;

			if (this._flag_Sauvegarde_Base_effectuee)
				this.Raise_ListeDocuments_Modifiee(false);

			// Nouveau ... Ui à vide.
			this.Model = new ReflexClient.Models.modelListeSocietes();
			this._vm_Config.Model = this.Model.Config;

			if (!this.Document_Nouveau())
				return false;

			// On réinitialise la vue pour revenir à la position start.
			this._vm_Config.Agencer_vue();

			return true;
		}

		/// <summary>
		/// Cette action est propre à chaque viewmodel
		/// </summary>
		/// <param name="p_Id_Xmldoc"></param>
		/// <returns>
		/// True : On a traité la demande
		/// False : On n'a rien fait
		/// </returns>
		public override bool Action_Ouvrir_Document(int p_Id_Xmldoc)
		{
			if (!this.Saisie_Enregistrer(true))
				return false;

			this.Model = new ReflexClient.Models.modelListeSocietes();
			this._vm_Config.Model = this.Model.Config;

			if (!this.Document_Ouvrir(p_Id_Xmldoc))
				return false;

			if (this._flag_Sauvegarde_Base_effectuee)
				this.Raise_ListeDocuments_Modifiee(false);

			// On réinitialise la vue pour revenir à la position start.
			this._vm_Config.Agencer_vue();

			return true;
		}

		/// <summary>
		/// Cette action est propre à chaque viewmodel
		/// </summary>
		/// <param name="p_voir_config"></param>
		public override void Action_Basculer_Vue_Config(bool p_voir_config)
		{
			if (p_voir_config)
				this._OriginalValues_Config = this.Model.Config.GetActualValues();
			else
			{
				// On réinitialise tous les filtres à one.
				this.Model_Initialiser_Filtres_Selection();
				this._vm_Config.Model_Decharger();
				if (this.Model.Config.HasChanges(this._OriginalValues_Config))
				{
					this.Action_Recharger_Liste();
				}
			}

		}

		#endregion


		#region Actions documents en mémoire

		/// <summary>
		/// Fonction crée un document simple pour affichage dans le helpdebug de la vue, cette fonction n'est pas lente.
		/// </summary>
		/// <returns></returns>
		public override ReflexClient.Common.claXMLListeParamRoot Creer_Document_Debug()
		{
			return new ReflexClient.Common.claXMLListeParamSocietes();
		}

		#endregion


		#region Heritage

		/// <summary>
		/// Fonction qui fait le lien entre claXMLListeParamSocietes en mémoire et les modèscontrols de l'ui en mémoire.
		/// </summary>
		protected override void Model_Heritage_Charger()
		{

			// Affichage du document en mémoire dans les contrôls.
			// ---------------------------------------
			if (String.IsNullOrWhiteSpace(this.row_DetailDoc.serial))
				this._Param_Actif = (ReflexClient.Common.claXMLListeParamSocietes)this._App_ListeParam.Get_New_ListeParam();
			else
			{
				CalreVo.Kernel.claXmlStream str = new CalreVo.Kernel.claXmlStream();

				object objConfig = (new ReflexClient.Common.claXMLListeParamSocietes());

				try
				{
					str.Deserialiser(this.row_DetailDoc.serial, ref objConfig);
					this._Param_Actif = (ReflexClient.Common.claXMLListeParamSocietes)objConfig;
				}
				catch (Exception e) 
				{
					this._Param_Actif = new ReflexClient.Common.claXMLListeParamSocietes();
					this.MessageBox_Show_Error(e.Message, ReflexClient.Common.claLangue.GetText(ReflexClient.Common.eCode.NS06302_Erreur_deserialisation_fichier_vehicule));
				}
			}
			this.Model_Charger_elements_commun(this.Model.Config, this._Param_Actif);
			

			if (this._oUser.Voir_Toutes_les_Societes)
				this.Model.Config.chk_init_filtre1 = this._Param_Actif.Initialisation.chk_mes; // On prend les mis en favoris
			else
				this.Model.Config.chk_init_filtre1 = true; // On est filtré sur mes favoris

			this.Model.Config.chk_init_favoris = this._Param_Actif.Initialisation.chk_favoris;
			this.Model.Config.chk_clients = this._Param_Actif.Selection.chk_clients;
			this.Model.Config.chk_prospects = this._Param_Actif.Selection.chk_prospects;
			this.Model.Config.chk_suspects = this._Param_Actif.Selection.chk_suspects;
			this.Model.Config.chk_concurrents = this._Param_Actif.Selection.chk_concurrents;
			this.Model.Config.chk_fournisseurs = this._Param_Actif.Selection.chk_fournisseurs;
			this.Model.Config.chk_init_recents = this._Param_Actif.Initialisation.chk_recents;
			if (this._oBag.UserInfo.Voir_Enregistrements_Annules)
				this.Model.Config.chk_annules = this._Param_Actif.Selection.chk_annules;
			else
				this.Model.Config.chk_annules = false;

			this.Model.Config.chk_partenaires = this._Param_Actif.Selection.chk_partenaires;
			this.Model.Config.chk_init_nouveaux = this._Param_Actif.Initialisation.chk_nouveaux;

			this.Model.Config.activer_filtre_avance = this._Param_Actif.Selection.activerfiltreavance;
			this.Model.Config.filtre_avance = this._Param_Actif.Selection.filtreavance;

			this._vm_Config.Model_Charger();

			this._OriginalValues_Config = this.Model.Config.GetActualValues();

			this.Model.AcceptChanges();
		}

		protected override void Model_Heritage_Decharger()
		{
			this.Raise_Demande_Liste_Colonnes(new EventArgs());

			this._vm_Config.Model_Decharger();
			this._Param_Actif.Header.Version = 4;

			// On sauvegarde le document dans son état actuel. = SAVE
			// -----------------------------------------------------

			this._Param_Actif.Selection.chk_clients = this.Model.Config.chk_clients;
			this._Param_Actif.Selection.chk_prospects = this.Model.Config.chk_prospects;
			this._Param_Actif.Selection.chk_suspects = this.Model.Config.chk_suspects;
			this._Param_Actif.Selection.chk_concurrents = this.Model.Config.chk_concurrents;
			this._Param_Actif.Selection.chk_fournisseurs = this.Model.Config.chk_fournisseurs;
			this._Param_Actif.Selection.chk_partenaires = this.Model.Config.chk_partenaires;
			this._Param_Actif.Initialisation.chk_recents = this.Model.Config.chk_init_recents;
			this._Param_Actif.Initialisation.chk_nouveaux = this.Model.Config.chk_init_nouveaux;
			this._Param_Actif.Initialisation.chk_mes = this.Model.Config.chk_init_filtre1;
			this._Param_Actif.Initialisation.chk_favoris = this.Model.Config.chk_init_favoris;
			this._Param_Actif.Selection.activerfiltreavance = this.Model.Config.activer_filtre_avance;
			this._Param_Actif.Selection.filtreavance = this.Model.Config.filtre_avance;
			this._Param_Actif.Selection.chk_annules = this.Model.Config.chk_annules;

			this._Colonnes_sont_Modifiees = this._App_ListeParam.Liste_Recuperer_Champs(this.dt_ChampRef,
																						this._Param_Actif.Tableau_Champs);

			this.Model_Decharger_elements_commun(this.Model.Config, this._Param_Actif);

			object oParView = this._Param_Actif;
			CalreVo.Kernel.claXmlStream str = new CalreVo.Kernel.claXmlStream();

			this.row_DetailDoc.serial = str.Serialiser_brut(oParView);
			this.row_DetailDoc.version = 4;

			this._App_Doc.Update_Datatable_Detail_Partage(this._ds_DetailDoc, this.Model.list_users_partage);
		}

		/// <summary>
		/// Fonction utilisée pour contrôler la version des xmldoc ouverts sont les version autorisées pour cette page.
		/// </summary>
		/// <returns></returns>
		protected override bool Model_Controler_version()
		{
			return true;
		}

		#endregion


		#region Actions constructeurs de requête




		public override ReflexClient.Common.ConvXmldocRoot Get_New_Convertisseur_XmlDoc()
		{
			return new ReflexClient.Common.ConvXmldocListeSocietes(this.dt_ChampRef);
		}

		/// <summary>
		/// Cette fonction construit les critères suplémentaires concernant l'enregistrement GROUPE
		/// </summary>
		/// <param name="p_filtre1_IsChecked"></param>
		/// <param name="p_filtre2_IsChecked"></param>
		/// <returns></returns>
		public override string Construire_Filtre_Specifique(bool p_filtre1_IsChecked,
																						bool p_filtre2_IsChecked)
		{
			string sRetour = String.Empty;

			if (p_filtre1_IsChecked)
			{
				sRetour = " and g.visible = 1 ";
			}

			return sRetour;
		}

		public override string Construire_SQL_Tri()
		{
			return this._vm_Config.Construire_SQL_Tri();
		}

		#endregion


		#region actions pour VueFiltre

		#endregion

		public override void Agencer_vue_Config()
		{
			this._vm_Config.Agencer_vue();
		}
	}
}
