using System;
using System.Runtime.CompilerServices;
using System.Windows;
using CalreVo.Kernel;
using ReflexClient.Common;
using ReflexClient.Models;
using ReflexClient.Fenetres;

namespace ReflexClient.ViewModels
{
	public class VM_ListeRdv : VM_ListeDonneesBase
	{
		#region 1 Evénements & Contructeur & Init

		public override bool Configuration_est_Modifiee => this.Model.Config.HasChanges();

		/// <summary>
		/// Procédure de sauvegarde de la configuration de la liste
		/// </summary>
		public override void Terminer()
		{
			base.Terminer();
			this.SubVM_Config.Terminer();
			this.Action_Enregistrer_Document();
		}

		/// <summary>
		/// Méthode de chargement de la vue
		/// </summary>
		public override void Charger_vue()
		{
			if (!this._Vue_est_active) return;
			if (!this.SubVM_Config.Vue_est_active) return;
			if (!this._ViewModel_est_Initialise)
			{
				this.Initialiser();
			}
			else if (this.Model_est_Charge && this._Liste_est_chargee)
			{
				this.Liste_Reafficher();
			}
		}

		/// <summary>Les couches de la liste : ses documents, sa configuration et les rendez-vous.</summary>
		protected override void Initialiser()
		{
			base.Initialiser();

			_App_Doc = new ReflexClient.AppLayer.claAppXmldoc(_oBag, _Domaine_Doc, (byte)_Id_Page);
			_iAppListeParam = new ReflexClient.AppLayer.claAppRdv(_oBag, _oBaseCliente);
			_App_ListeParam = new ReflexClient.AppLayer.claAppListeParamRdv(_oBag, _oBaseCliente);
			_App_ListeParam.Initialiser();
			_dt_Groupe = _App_ListeParam.Get_table_Groupes();
			_ViewModel_est_Initialise = true;
			Raise_ViewModel_Initialise(new EventArgs());
		}

		/// <summary>
		/// Constructeur
		/// </summary>
		public VM_ListeRdv(claBag p_oBag, AppLayer.ClaAppLayer p_oBaseCliente)
			: base(p_oBag, p_oBaseCliente, ePage.LISTE_RDV, eSchemaTable.RDV)
		{
			this.focus_Config = new VM_ListeRdvConfig(_oBag, p_oBaseCliente, this);
			this._Nom_colonne_Soundex = "";
			this._Titre_Domaine_Liste = this._oLocal.GetText(Asy.IdRes, "", "");
			this._Lib_Watermark_Recherche = this._oLocal.GetText(Asy.IdRes, "", "");
		}

		#endregion

		#region 21 Propriétés relative au domaine métier

		public new Models.modelListeRdv Model
		{
			get { return (Models.modelListeRdv)this._Model; }
			set { this.SetProperty(ref this._Model, value); }
		}


		public VM_ListeRdvConfig SubVM_Config
		{
			get => this.focus_Config;
			set => this.SetProperty(ref this.focus_Config, value);
		}
		VM_ListeRdvConfig focus_Config = null;

		#endregion

		#region 50 Méthodes de type Get

		public override bool Action_Nouveau_Document()
		{
			if (!this.Saisie_Enregistrer()) return false;
			if (this._flag_Sauvegarde_Base_effectuee)
				Raise_ListeDocuments_Modifiee(false);
			this.Model = new Models.modelListeRdv();
			this.SubVM_Config.Model = this.Model.Config;
			if (!Document_Nouveau()) return false;
			this.SubVM_Config.Agencer_vue();
			return true;
		}

		/// <summary>
		/// Méthode publique qui ouvre un document et teste d'abord si des modifications en cours doivent être sauvegardées
		/// </summary>
		//<param name="p_Id_Xmldoc"></param>
		//<returns></returns>
		public override bool Action_Ouvrir_Document(int p_Id_Xmldoc)
		{
			if (!this.Saisie_Enregistrer()) return false;
			this.Model = new Models.modelListeRdv();
			this.SubVM_Config.Model = this.Model.Config;
			if (!Document_Ouvrir(p_Id_Xmldoc)) return false;
			if (this._flag_Sauvegarde_Base_effectuee)
				Raise_ListeDocuments_Modifiee(false);
			this.SubVM_Config.Agencer_vue();
			return true;
		}

		public override void Action_Basculer_Vue_Config(bool p_voir_config)
		{
			if (p_voir_config)
			{
				this._OriginalValues_Config = this.Model.Config.GetActualValues();
				return;
			}
			else
			{
				Model_Initialiser_Filtres_Selection();
				SubVM_Config.Model_Decharger();
			}
			if (this.Model.Config.HasChanges(_OriginalValues_Config)) this.Action_Recharger_Liste();
		}
		#endregion

		#region 51 Méthodes de Liste (ClaAppLayer)


		/// <summary>
		/// Method publique qui Crée un document de paramètres de configuration de la liste des rendez-vous
		/// </summary>
		//<returns>Document XML de paramètres de configuration relatif à la liste des rendez-vous
		public override claXMLListeParamRoot Creer_Document_Debug()
		{
			return new claXMLListeParamRdv();
		}

		claXMLListeParamRdv _oListeParam;
		protected override void Model_Heritage_Charger()
		{
			if (string.IsNullOrWhiteSpace(this.row_DetailDoc.serial))
			{
				this._oListeParam = (claXMLListeParamRdv)this._App_ListeParam.Get_New_ListeParam();
			}
			else
			{
				var rdr = new claXmlStream();
				object docParam = new claXMLListeParamRdv();
				try
				{
					rdr.Deserialiser(this.row_DetailDoc.serial, ref docParam);
					this._oListeParam = (claXMLListeParamRdv)docParam;
				}
				catch (Exception ex)
				{
					this._oListeParam = new claXMLListeParamRdv();
					MessageBox_Show_Error($"{ex.Message}");
				}
			}

			//Déclencher la fonction de chargement spécfique commune aux listes dérivées de LIST_BASE
			Model_Charger_elements_commun(this.Model.Config, this._oListeParam);

			//CHARGEMENT PROPRE A LA LISTE
			//Charger les valeurs particulières à la liste des rendez-vous
			this.Model.Config.chk_init_nouveaux = this._oListeParam.Initialisation.chk_nouveaux;
			this.Model.Config.id_fam_rdv = this._oListeParam.Selection.id_fam_rdv;
			this.Model.Config.id_user_agenda = this._oListeParam.Selection.id_user_agenda;
			this.Model.Config.sld_horizon_passe = 53;
			this.Model.Config.chk_init_recents = this._oListeParam.Initialisation.chk_recents;
			this.Model.Config.chk_init_filtre1 = this._oListeParam.Initialisation.chk_mes;
			this.Model.Config.chk_init_filtre2 = this._oListeParam.Initialisation.chk_mes_societes;
			if (!(this._oListeParam.Selection.horizon_passe == 999)) this.Model.Config.sld_horizon_passe = this._oListeParam.Selection.horizon_passe;
			if (this._oListeParam.Selection.horizon_futur == 999)
				this.Model.Config.sld_horizon_futur = 53;
			else
				this.Model.Config.sld_horizon_futur = this._oListeParam.Selection.horizon_futur;
			this.Model.Config.chk_previsionnel = this._oListeParam.Selection.chk_previsionnel;
			this.Model.Config.chk_annules = this._oBag.UserInfo.Voir_Enregistrements_Annules ? this._oListeParam.Selection.chk_annules : false;

			this.Model.Config.activer_filtre_avance = _oListeParam.Selection.activerfiltreavance;
			this.Model.Config.filtre_avance = _oListeParam.Selection.filtreavance;

			this.SubVM_Config.Model_Charger();
			_OriginalValues_Config = this.Model.Config.GetActualValues();
			this.Model.AcceptChanges();
		}

		/// <summary>
		/// Le modèle vers le document de paramètres, l'inverse de Model_Heritage_Charger
		/// </summary>
		protected override void Model_Heritage_Decharger()
		{
			Raise_Demande_Liste_Colonnes(new EventArgs());
			this.SubVM_Config.Model_Decharger();
			this._oListeParam.Header.Version = 4;

			this._oListeParam.Initialisation.chk_nouveaux = this.Model.Config.chk_init_nouveaux;
			this._oListeParam.Initialisation.chk_recents = this.Model.Config.chk_init_recents;
			this._oListeParam.Initialisation.chk_mes = this.Model.Config.chk_init_filtre1;
			this._oListeParam.Initialisation.chk_mes_societes = this.Model.Config.chk_init_filtre2;
			this._oListeParam.Selection.id_fam_rdv = this.Model.Config.id_fam_rdv;
			this._oListeParam.Selection.id_user_agenda = (short)this.Model.Config.id_user_agenda;
			this._oListeParam.Selection.horizon_passe = this.Model.Config.sld_horizon_passe;
			this._oListeParam.Selection.horizon_futur = this.Model.Config.sld_horizon_futur;
			this._oListeParam.Selection.chk_previsionnel = this.Model.Config.chk_previsionnel;
			this._oListeParam.Selection.chk_annules = this.Model.Config.chk_annules;
			this._oListeParam.Selection.activerfiltreavance = this.Model.Config.activer_filtre_avance;
			this._oListeParam.Selection.filtreavance = this.Model.Config.filtre_avance;

			this._Colonnes_sont_Modifiees = this._App_ListeParam.Liste_Recuperer_Champs(this.dt_ChampRef, this._oListeParam.Tableau_Champs);
			Model_Decharger_elements_commun(this.Model.Config, this._oListeParam);

			this.row_DetailDoc.serial = new claXmlStream().Serialiser_brut(this._oListeParam);
			this.row_DetailDoc.version = 4;
			this._App_Doc.Update_Datatable_Detail_Partage(this._ds_DetailDoc, this.Model.list_users_partage);
		}

		protected override bool Model_Controler_version()
		{
			return true;
		}

		/// <summary>
		/// Fonction qui prépare le convertisseur qui permet de lire le documennt XML et de transformer son contenu
		/// en un dataset qui peut être affiché à l'utilisateur
		/// </summary>
		/// <returns>Convertisseur de la liste des rendez-vous</returns>
		public override ConvXmldocRoot Get_New_Convertisseur_XmlDoc()
		{
			return new ConvXmldocListeRdv(this.dt_ChampRef);

		}

		public override string Construire_Filtre_Specifique(bool p_filtre1_IsChecked, bool p_filtre2_IsChecked)
		{
			var filtre = string.Empty;

			// si la case "Oder IS Not Null" est cochée afficher juste les docs qui sont attachés au compte
			if (p_filtre1_IsChecked)
			{
				SqlTools.addAnd(ref filtre, "ODER is not null");
			}

			//Ajouter une clause and si la case "Retirer docs sans dossier"
			if (p_filtre2_IsChecked)
			{
				//ATTENTION: Les conditions de filtre utilisent la table REFLEX_DOCS en tant que table principale.
				SqlTools.addAnd(ref filtre, "ID_DOS IS NOT NULL");
			}

			return filtre;
		}

		public override bool Liste_Heritage_Charger_Donnees(bool p_ChargerListeVide, eDemandeRequeteSQL p_Demande_Requete)
		{
			this._Msg_Test_Syntaxe = "";

			//Réinitialiser le filtre de recherche
			_iAppListeParam.Filtre_DataBase = "";
			_iAppListeParam.Id_Unique = -1;
			_dt_ChampRef.ClearRequired();

			//Si on demande de charger une liste vide
			if (p_ChargerListeVide)
			{
				string strFiltre = _iAppListeParam.Filtre_DataBase;
				SqlTools.addAnd(ref strFiltre, "1=0");
				_iAppListeParam.Filtre_DataBase = strFiltre;
			}

			string sFiltre = _iAppListeParam.Filtre_DataBase;

			//Ajouter le filtre détaillé à partir des filtres
			SubVM_Config.Construire_SQL_Filtres_rapides(ref sFiltre);
			_iAppListeParam.Filtre_DataBase = sFiltre;

			//Ajouter le filtre des docs annulés
			_iAppListeParam.InclureAnnules = Model.Config.chk_annules;

			//Construire le filtre de la recherche
			if (!this.SubVM_Config.Filtres_Construire_SQL_Filtres())
			{
				this.MessageBox_Show_Stop(this._oLocal.GetText(Asy.IdRes, "SYNTAX_ERROR"), "");
				return false;
			}
			//ajouter le filtre avancé
			if (SubVM_Config.Model.activer_filtre_avance)
			{
				string strFiltre = _iAppListeParam.Filtre_DataBase;
				SqlTools.addAnd(ref strFiltre, StringTools.Retirer_Lignes_Commentaire(SubVM_Config.Model.filtre_avance, "--"));
				_iAppListeParam.Filtre_DataBase = strFiltre;

			}
			
			//Sélectionner les colonnes de tri
			this.SubVM_Config.Selectionner_Colonnes_Tri();

			return Liste_Remplir_Dataset(p_Demande_Requete);
		}

		public override string Construire_SQL_Tri()
		{
			return SubVM_Config.Construire_SQL_Tri();
		}

		#endregion

		#region 70 Méthodes Private

		public override void Agencer_vue_Config()
		{
			this.SubVM_Config.Agencer_vue();
		}
		#endregion
	}
}
