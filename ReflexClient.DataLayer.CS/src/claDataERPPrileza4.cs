using System;
using System.Data;
using ReflexClient.Common;
using CalreVo.Data;

namespace ReflexClient.DataLayer
{
	/// <summary>
	/// Classe d'accï¿½s aux donnï¿½es.
	/// </summary>
	/// <remarks>
	/// <para>Les donnï¿½es sont celles paramï¿½trï¿½es dans les tables Reflex.</para>
	/// <para>Ici la gestion de l'ERP Prileza.</para>
	/// </remarks>
	public class claDataERPPrileza4 : claDataERPAbstract4
    {
        #region Constructeur

        public claDataERPPrileza4() : this(0) {}

        public claDataERPPrileza4(byte p_Id_Env) : base(p_Id_Env)
        {
            Init_OpenSoftware_Customization_Configuration();
        }

        #endregion Constructeur

        #region Variables

        DataSet _dsConsulte;

        #endregion Variables

        #region Remplissage de la dll

        private bool Load_Liste_Of(DataSet ds, string p_Table, string p_ColonneCle)
        {
            claDataAdapter da = _oDataObjectProvider.NewDataAdapter();
            
            da.SelectText = "SELECT CODE AS COD, LIB ";
            da.SelectText += "FROM TABREPAL WHERE NFOIS <> 9 ";
            da.SelectText += "AND SOC = '" + Echapper_Sql(ERP_Code_Societe) + "' ";
            da.SelectText += "AND IDTABLE = '" + p_Table + "' AND CODE = '" + p_ColonneCle + "' ";
            da.SelectText += "ORDER BY CODE";
            da.AddTableMappings("parametre");

            if (!da.Fill(ds))
            {
                base.f_Catch_Error(da.ErrorMsg, da.SelectText, "Erreur au chargement des parametres",
                    (p_Table + " sur colonne " + p_ColonneCle));
                return false;
            }
            
            return true;
        }

        /// <summary>
        /// Chargement des tables Voluzone.
        /// </summary>
        /// <returns></returns>
        private bool Load_Tables()
        {
            DataTable oDataTable;

            // si dï¿½jï¿½ fait, on s'en va.
            if (_dsConsulte != null)
                return true;

            // instanciation du dataset
            _dsConsulte = new DataSet();

            // table auxiliaire de lecture des paramï¿½tres gï¿½nï¿½raux
            oDataTable = new DataTable("parametre");
            _dsConsulte.Tables.Add(oDataTable);
            if (!Load_Liste_Of(_dsConsulte, "PARAMT", "PARAM2"))
                return false;

            return true;
        }

        /// <summary>
        /// Doublement des apostrophes d'une valeur inseree dans une requete.
        /// </summary>
        private static string Echapper_Sql(string p_Valeur)
        {
            return p_Valeur == null ? null : p_Valeur.Replace("'", "''");
        }

        #endregion Remplissage de la dll

        #region Mï¿½thodes publiques

        /// <summary>
        /// Comparaison de la version ERP installï¿½e par rapport ï¿½ la version ERP configure dans Reflex
        /// </summary>
        /// <param name="p_Version_ERP">Version de la base de donnï¿½es de l'ERP installï¿½ (reu en paramï¿½tre)</param>
        /// <param name="p_Version_Minimale">Version configure dans Reflex</param>
        /// <returns>0 = OK, 1 MAJ ERP ncessaire, 2 MAJ Reflex ncessaire</returns>
        public override int ControleVersionBaseERP(string p_Version_ERP, ref string p_Version_Minimale, ref string p_Version_Maximale)
        {
            if (p_Version_ERP.Length == 0)
                return -1;

            string l_Version_Possible_Minimale_ssPrefixe = p_Version_Minimale;
            string l_Version_Possible_Maximale_ssPrefixe = p_Version_Maximale;

            // cas particulier de la version 7
            if(p_Version_ERP.StartsWith("VS7"))
            {
                p_Version_ERP = "S7" + p_Version_ERP.Substring(3);
                p_Version_Minimale = "VS7" + p_Version_Minimale.Substring(3);
            }

            return base.ControleVersionBaseERP(p_Version_ERP, ref l_Version_Possible_Minimale_ssPrefixe, ref l_Version_Possible_Maximale_ssPrefixe);
        }

        /// <summary>
        /// Recuperation des categories
        /// </summary>
        /// <param name="ds">Dataset dans lequel se fait le remplissage</param>
        /// <returns>True si le remplissage s'est bien dï¿½roulï¿½, False s'il y a eu une erreur quelconque</returns>
		public override bool Fill_Liste_Categorie(dsParamERP0 ds)
        {
            return Fill_Liste_Param(ds, "CATEG");
        }

        /// <summary>
        /// Recuperation des origines
        /// </summary>
        /// <param name="ds">Dataset dans lequel se fait le remplissage</param>
        /// <returns>True si le remplissage s'est bien dï¿½roulï¿½, False s'il y a eu une erreur quelconque</returns>
		public override bool Fill_Liste_Origine(dsParamERP0 ds)
        {
            return Fill_Liste_Param(ds, "ORIGO");
        }

        /// <summary>
        /// Recuperation des secteurs d'activite
        /// </summary>
        /// <param name="ds">Dataset dans lequel se fait le remplissage</param>
        /// <returns>True si le remplissage s'est bien dï¿½roulï¿½, False s'il y a eu une erreur quelconque</returns>
		public override bool Fill_Liste_Sect_activite(dsParamERP0 ds)
        {
            return Fill_Liste_Param(ds, "SACT");
        }

        /// <summary>
        /// Recuperation des commerciaux
        /// </summary>
        /// <param name="ds">Dataset dans lequel se fait le remplissage</param>
        /// <returns>True si le remplissage s'est bien dï¿½roulï¿½, False s'il y a eu une erreur quelconque</returns>
		public override bool Fill_Liste_Commercial(dsParamERP0 ds)
        {
            return Fill_Liste_Param(ds, "VENDE");
        }

        /// <summary>
        /// Recuperation des suivi d'affaires
        /// </summary>
        /// <param name="ds">Dataset dans lequel se fait le remplissage</param>
        /// <returns>True si le remplissage s'est bien dï¿½roulï¿½, False s'il y a eu une erreur quelconque</returns>
		public override bool Fill_Liste_Suivi_affaire(dsParamERP0 ds)
        {
            return Fill_Liste_Param(ds, "AFFAI");
        }

        /// <summary>
        /// Recuperation des secteurs geographiques
        /// </summary>
        /// <param name="ds">Dataset dans lequel se fait le remplissage</param>
        /// <returns>True si le remplissage s'est bien dï¿½roulï¿½, False s'il y a eu une erreur quelconque</returns>
		public override bool Fill_Liste_Sect_geo(dsParamERP0 ds)
        {
            return Fill_Liste_Param(ds, "SGEO");
        }

        /// <summary>
        /// Recuperation des modes de reglement
        /// </summary>
        /// <param name="ds">Dataset dans lequel se fait le remplissage</param>
        /// <returns>True si le remplissage s'est bien dï¿½roulï¿½, False s'il y a eu une erreur quelconque</returns>
		public override bool Fill_Liste_Mode_Reglement(dsParamERP0 ds)
        {
            return Fill_Liste_Param(ds, "MODRG");
        }

        /// <summary>
        /// Recuperation des echeances
        /// </summary>
        /// <param name="ds">Dataset dans lequel se fait le remplissage</param>
        /// <returns>True si le remplissage s'est bien dï¿½roulï¿½, False s'il y a eu une erreur quelconque</returns>
		public override bool Fill_Liste_Echeance(dsParamERP0 ds)
        {
            return Fill_Liste_Param(ds, "ECHEA");
        }

        /// <summary>
        /// Recuperation des validites
        /// </summary>
        /// <param name="ds">Dataset dans lequel se fait le remplissage</param>
        /// <returns>True si le remplissage s'est bien dï¿½roulï¿½, False s'il y a eu une erreur quelconque</returns>
		public override bool Fill_Liste_Validite(dsParamERP0 ds)
        {
            return Fill_Liste_Param(ds, "VALTE");
        }

        /// <summary>
        /// Recuperation des titres
        /// </summary>
        /// <param name="ds">Dataset dans lequel se fait le remplissage</param>
        /// <returns>True si le remplissage s'est bien dï¿½roulï¿½, False s'il y a eu une erreur quelconque</returns>
		public override bool Fill_Liste_Titre(dsParamERP0 ds)
        {
            return Fill_Liste_Param(ds, "TIT");
        }
        
        /// <summary>
        /// Recuperation des civilites
        /// </summary>
        /// <param name="ds">Dataset dans lequel se fait le remplissage</param>
        /// <returns>True si le remplissage s'est bien dï¿½roulï¿½, False s'il y a eu une erreur quelconque</returns>
		public override bool Fill_Liste_Civilite(dsParamERP0 ds)
        {
            return Fill_Liste_Param(ds, "CIVI");
        }

        /// <summary>
        /// Recuperation des formes juridiques
        /// </summary>
        /// <param name="ds">Dataset dans lequel se fait le remplissage</param>
        /// <returns>True si le remplissage s'est bien dï¿½roulï¿½, False s'il y a eu une erreur quelconque</returns>
		public override bool Fill_Liste_Forme_juridi(dsParamERP0 ds)
        {
            return Fill_Liste_Param(ds, "FORJU");
        }

        /// <summary>
        /// Lecture des mesures de la societe.
        /// </summary>
        public override bool Fill_Liste_Mesures_ERP(dsMesureConfig.dtMesureDataTable dt, string p_AbreviationTableCube, string p_AbreviationCube)
        {
            int i;
            string l_sReq;
            string l_mesure;
            dsMesureConfig.dtMesureRow l_MesureRow = null;
            DataRow[] l_drMesures;
            short l_Numerique;

            // chargement des colonnes.
            if (!Load_Tables())
                return false;

            l_sReq = "METABASE LIKE '" + p_AbreviationTableCube.ToUpper() + "_%' ";
            l_mesure = null;
            l_Numerique = 0;

            // recherche des mesures
            l_drMesures = _dsConsulte.Tables["parametre"].Select(l_sReq);
            for (i = 0; i < l_drMesures.Length; i++)
            {
                l_mesure = (string)l_drMesures[i][0];

                int l_nPos = l_mesure.IndexOf(" ");
                if (l_nPos <= 10)
                    continue;
                if (l_nPos >= l_mesure.Length - 1)
                    continue;

                l_Numerique = System.Convert.ToInt16(l_mesure.Substring(8, 3));

                // tests de non existence
                if (l_Numerique < 1)
                    continue;
                if (l_Numerique > 100)
                    continue;

                // ajout de la ligne
                l_MesureRow = dt.InitNewRow();
                l_MesureRow.Index = l_Numerique;
                l_MesureRow.LongName = l_mesure.Substring(l_nPos + 3).Trim();
                l_MesureRow.ShortName = l_MesureRow.LongName;
                l_MesureRow.SetFieldName_Mesure_ERP();

                if (dt.Rows.Contains(l_MesureRow.FieldName))
                    continue;

                dt.Rows.Add(l_MesureRow);
            }

            return true;
        }

        /// <summary>
        /// Recuperation du libelle du parametre dont le code est en parametre
        /// </summary>
        /// <param name="p_ParametreERP">code du parametre</param>
        /// <param name="p_Indice">indice pour les parametres qui en prennent un (mesures notamment, ï¿½ partir de la 8)</param>
        /// <returns>True si le remplissage s'est bien dï¿½roulï¿½, False s'il y a eu une erreur quelconque</returns>
		public override bool Get_Libelle_Parametre(eParametreERP p_ParametreERP, int p_Indice)
        {
            if (p_ParametreERP == eParametreERP.MESURE)
                return Get_Libelle_Mesure(p_Indice);

            return Get_Libelle_Parametre_ERP(p_ParametreERP, p_Indice);
        }

        /// <summary>
        /// Libelle d'une mesure.
        /// </summary>
        private bool Get_Libelle_Mesure(int p_NumMesure)
        {
            string l_Req;
            string l_Mesure = null;
            DataRow[] l_Rows;
            int i;

            ERP_Libelle_Trouve = false;
            ERP_Libelle_Parametre = "";

            // chargement des colonnes.
            if (!Load_Tables())
                return false;

            l_Req = string.Format(
                "METABASE LIKE '{0}_%' ",
                p_NumMesure);

            // recherche des mesures
            l_Rows = _dsConsulte.Tables["parametre"].Select(l_Req);
            for (i = 0; i < l_Rows.Length; i++)
            {
                l_Mesure = (string)l_Rows[i][0];
                if (l_Mesure.Length <= 20)
                    continue;
                ERP_Libelle_Trouve = true;
                ERP_Libelle_Parametre = l_Mesure.Substring(20);
                return true;
            }

            return true;
        }
        #endregion Mï¿½thodes publiques

        #region Mï¿½thodes privï¿½es
        /// <summary>
        /// Requete de lecture d'un champ de la table des parametres de la societe courante.
        /// </summary>
        /// <param name="p_Champ">Champ a lire</param>
        /// <param name="p_IdTable">Identifiant de la table de parametres</param>
        /// <param name="p_IdElement">Identifiant de l'element</param>
        /// <returns>La requete complete</returns>
        private string Get_Requete_Parametre(string p_Champ, int p_IdTable, int p_IdElement)
        {
            return string.Format(
                "SELECT {3} FROM TABREPAL WHERE NFOIS <> 9 AND IDTABLE = {0} AND IDELEM = {1} AND SOC = '{2}' ",
                p_IdTable.ToString(), p_IdElement, Echapper_Sql(ERP_Code_Societe), p_Champ);
        }

        /// <summary>
        /// Dans cette mï¿½thode on initialise les versions de base ERP acceptï¿½es pour chaque type de cube
        /// </summary>
        private void Init_OpenSoftware_Customization_Configuration()
        {
            VersionBaseMinimaleERP[eTypeCube.TYPE_CUBE_PROJET] = claDataBaseScripts.VersionBasePrilezaMinimale_dev;
            VersionBaseMaximaleERP[eTypeCube.TYPE_CUBE_PROJET] = claDataBaseScripts.VersionBasePrilezaMaximale;

            VersionBaseMinimaleERP[eTypeCube.TYPE_CUBE_COMMANDE] = claDataBaseScripts.VersionBasePrilezaMinimale_cde;
            VersionBaseMaximaleERP[eTypeCube.TYPE_CUBE_COMMANDE] = claDataBaseScripts.VersionBasePrilezaMaximale;

            VersionBaseMinimaleERP[eTypeCube.TYPE_CUBE_FACTURE] = claDataBaseScripts.VersionBasePrilezaMinimale_fac;
            VersionBaseMaximaleERP[eTypeCube.TYPE_CUBE_FACTURE] = claDataBaseScripts.VersionBasePrilezaMaximale;

            VersionBaseMinimaleERP[eTypeCube.TYPE_CUBE_FOURNISSEUR] = claDataBaseScripts.VersionBasePrilezaMinimale_ach;
            VersionBaseMaximaleERP[eTypeCube.TYPE_CUBE_FOURNISSEUR] = claDataBaseScripts.VersionBasePrilezaMaximale;

            VersionBaseMinimaleERP[eTypeCube.TYPE_CUBE_SUIVI_AFFAIRE] = claDataBaseScripts.VersionBasePrilezaMinimale_scf;
            VersionBaseMaximaleERP[eTypeCube.TYPE_CUBE_SUIVI_AFFAIRE] = claDataBaseScripts.VersionBasePrilezaMaximale;

            VersionBaseMinimaleERP[eTypeCube.TYPE_CUBE_MODELE_DEVIS_PROFORMA] = claDataBaseScripts.VersionBasePrilezaMinimale_pro;
            VersionBaseMaximaleERP[eTypeCube.TYPE_CUBE_MODELE_DEVIS_PROFORMA] = claDataBaseScripts.VersionBasePrilezaMaximale;

            VersionBaseMinimaleERP[eTypeCube.TYPE_CUBE_FICHE_LIVRAISON] = claDataBaseScripts.VersionBasePrilezaMinimale_liv;
            VersionBaseMaximaleERP[eTypeCube.TYPE_CUBE_FICHE_LIVRAISON] = claDataBaseScripts.VersionBasePrilezaMaximale;

            VersionBaseMinimaleERP[eTypeCube.TYPE_CUBE_COMMERCIAL] = claDataBaseScripts.VersionBasePrilezaMinimale_aff;
            VersionBaseMaximaleERP[eTypeCube.TYPE_CUBE_COMMERCIAL] = claDataBaseScripts.VersionBasePrilezaMaximale;
        }
        #endregion Mï¿½thodes privï¿½es

        #region Gestion de la Version

        public override bool Init_Version_ERP(eTypeCube p_TypeCube)
        {
            new claDataBaseScripts();

            claDataCommand Clause = null;
            string clCode_TYPREN = null;
            int l_TypeCube;

            RAZ_Erreur();

            Clause = _oDataObjectProvider.NewDataCommand();
            l_TypeCube = (int)p_TypeCube;
            clCode_TYPREN = string.Format("{0}", l_TypeCube);

            Clause.CommandText =
                "SELECT IPALI FROM TABREPAL WHERE NFOIS <> 9 AND SOC = '" + Echapper_Sql(ERP_Code_Societe) +
                "' AND IDTABLE = " + clCode_TYPREN + " ";
            
            if (!Clause.ExecuteScalar())
            {
                base.f_Catch_Error(Clause.ErrorMsg, Clause.CommandText, "Erreur a la recherche de la version de l'ERP distant", "");
                return false;
            }
            
            if (Clause.NotFound)
                return false;

            Version_ERP[p_TypeCube] = ((object)Clause.Result).ToString().TrimEnd(null);

            return true;
        }

        /// <summary>
        /// Contrï¿½le si la base de donnï¿½e de l'ERP distant correspond ï¿½ celle demandï¿½e
        /// </summary>
        /// <param name="p_Cod_Societe_ERP">Code de la sociï¿½tï¿½ ï¿½ contrï¿½ler</param>
        /// <returns>True si la correspondance est constatï¿½e, False sinon</returns>
        public override bool Init_Societe_ERP(string p_Cod_Societe_ERP)
        {
            claDataCommand Clause = null;

            RAZ_Erreur();
            ERP_Code_Societe = p_Cod_Societe_ERP;
            _ErpPRILEZA_SocieteId = "";

            Clause = _oDataObjectProvider.NewDataCommand();
            Clause.CommandText = "Select 1 from TABSOC where NFOIS <> 9 and CODSO = '" + Echapper_Sql(ERP_Code_Societe) + "' ";

            if (!Clause.ExecuteScalar())
            {
                base.f_Catch_Error("Erreur ï¿½ la recherche de existence de la sociï¿½tï¿½ : " + Clause.ErrorMsg, Clause.CommandText, "Erreur ï¿½ la recherche de existence de la sociï¿½tï¿½ ", "");
                return false;
            }
            
            if (Clause.NotFound)
            {
                ERP_Code_Societe = "";
                return false;
            }

            _ErpPRILEZA_SocieteId = ((object)Clause.Result).ToString().TrimEnd(null);

            return true;
        }

        /// <summary>
        /// Rï¿½cupï¿½ration du code de l'environnement qui est associï¿½ ï¿½ la base de donnï¿½e courante.
        /// </summary>
        /// <returns>True si la correspondance est constatï¿½e, False sinon</returns>
        public override bool Init_Environnement_ERP()
        {
            claDataCommand Clause = null;
            string config = null;

            RAZ_Erreur();
            _ErpPRILEZA_EnvironnementId = 0;
            _CodeEnv = 0;

            Clause = _oDataObjectProvider.NewDataCommand();
            Clause.CommandText = Get_Requete_Parametre("CONFIG", 1, 2);

            if (!Clause.ExecuteScalar())
            {
                base.f_Catch_Error(Clause.ErrorMsg, Clause.CommandText, "Erreur ï¿½ la recherche du code de l'environnement de l'ERP distant", "");
                return false;
            }

            if (Clause.NotFound)
            {
                this._ErrorMsg = "Aucun code de l'environnement ne correspond ï¿½ la base de donnï¿½e courante";
                return false;
            }

            config = ((object)Clause.Result).ToString();
            if (string.IsNullOrWhiteSpace(config))
            {
                base.f_Catch_Error("Environnement invalide dans l'ERP distant", Clause.CommandText, "Erreur ï¿½ la recherche du code de l'environnement de l'ERP distant", "");
                return false;
            }

            if (!byte.TryParse(config, out _ErpPRILEZA_EnvironnementId))
            {
                base.f_Catch_Error("Environnement '" + config + "' invalide dans l'ERP distant", Clause.CommandText, "Erreur ï¿½ la recherche du code de l'environnement de l'ERP distant", "");
                return false;
            }

            _CodeEnv = _ErpPRILEZA_EnvironnementId;
            return true;
        }
        #endregion Gestion de la Version
    }
}
