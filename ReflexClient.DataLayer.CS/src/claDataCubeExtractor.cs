using System;
using System.Data;
using CalreVo.Data;
using ReflexClient.Common;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;

namespace ReflexClient.DataLayer
{
    /// <summary>
    /// Contient les méthodes permettant d'extraire les données pour les cubes.
    /// </summary>
    public partial class claDataCubeExtractor : claDataAccess4
    {
        private claSchemaBase oSchemaBase;
        private dsCubeSchema _dsCubeSchema;
        private dsCubeSchema.dtCubeInfoRow drCubeInfoRow;
        private bool _bCalcul_Fusionner_Magasin_Externe;
        private claXMLCubeExternaldataSchema _oSchema_Magasin_Externe;
        private claDataBulkCopy oBulkCopy;
        private dsCubeConfig.dtCubeMesureSelectDataTable _dt_MesureSelectFull;
        private claDataCubeDateFactory oDateFactory;

        private string t_NomTableBase = "";
        private string t_TempTableName = "";
        private string t_NomMesureDefaut = "";
        private string t_ExpressionTestMesure = "";
        private string t_Filtre_Specifique = "";
        private string t_Filtre_Selection = "";
        private string t_Filtre = "";
        private string t_Filtre_Avance = "";
        private string t_Filtre_Temp = "";

        private string t_Text_Aucun = "";
        private string t_Text_Inconnu = "";
        private string t_Text_NonRenseigne = "";
        private string t_Text_NonCloture = "";
        private string t_Text_Groupe = "";

        private List<string> _ListeCat = new List<string>();
        private List<string> _ListeCatFilter = new List<string>();

        private ArrayList arl_Jointure = new ArrayList();
        private ArrayList arl_Jointure_Temp = new ArrayList();

        private string SQLE_Select_Mesures = "";
        private string SQLE_Calcul_Mesures = "";
        private string SQLE_From = "";
        private string SQLE_Where = "";
        private string SQLE_Where_Temp = "";
        private string SQLE_GroupBy = "";
        private string SQLE_OrderBy = "";

        /// <summary>
        /// Initialise une nouvelle instance de la classe <see cref="claDataCubeExtractor"/> Provider.
        /// </summary>
        public claDataCubeExtractor(byte p_Id_env, claDataBase p_Base, dsCubeSchema p_dsCubeSchema, string p_NomTableBase)
            : base(p_Id_env, p_Base)
        {
            _dsCubeSchema = p_dsCubeSchema;
            drCubeInfoRow = (dsCubeSchema.dtCubeInfoRow)_dsCubeSchema.dtCubeInfo.Rows[0];
            oSchemaBase = new claSchemaBase();
            oDateFactory = new claDataCubeDateFactory(p_Base);

            Get_Special_Dimension_Tables();

            this.t_NomTableBase = p_NomTableBase;

        }

        /// <summary>
        /// Gets ou sets - flag_Calcul_Fusionner_Magasin_Externe.
        /// Ne calculer que les magasins existants dans les données externes.
        /// </summary>
        public bool flag_Calcul_Fusionner_Magasin_Externe
        {
            get { return _bCalcul_Fusionner_Magasin_Externe; }
            set { _bCalcul_Fusionner_Magasin_Externe = value; }
        }

        /// <summary>
        /// Gets ou sets - "Schema_Magasin_Externe".
        /// </summary>
        public claXMLCubeExternaldataSchema Schema_Magasin_Externe
        {
            get { return _oSchema_Magasin_Externe; }
            set { _oSchema_Magasin_Externe = value; }
        }

        /// <summary>
        /// Gets ou sets - oDateFactory.
        /// </summary>
        public claDataCubeDateFactory DateFactory
        {
            get { return oDateFactory; }
            set { oDateFactory = value; }
        }

        /// <summary>
        /// Gets ou sets - "TempTableName".
        /// </summary>
        public string TempTableName
        {
            get { return t_TempTableName; }
            set { t_TempTableName = value; }
        }

        /// <summary>
        /// Gets ou sets - "NomMesureDefaut".
        /// </summary>
        public string NomMesureDefaut
        {
            get { return t_NomMesureDefaut; }
            set { t_NomMesureDefaut = value; }
        }

        /// <summary>
        /// Gets ou sets - "ExpressionTestMesure".
        /// </summary>
        public string ExpressionTestMesure
        {
            get { return t_ExpressionTestMesure; }
            set { t_ExpressionTestMesure = value; }
        }

        /// <summary>
        /// Gets ou sets - "Filtre".
        /// </summary>
        public string Filtre_Specifique
        {
            get { return t_Filtre_Specifique; }
            set { t_Filtre_Specifique = value; }
        }

        /// <summary>
        /// Gets ou sets - "Filtre".
        /// </summary>
        public string Filtre_Selection
        {
            get { return t_Filtre_Selection; }
            set { t_Filtre_Selection = value; }
        }

        /// <summary>
        /// Gets ou sets - "Filtre".
        /// </summary>
        public string Filtre_Avance
        {
            get { return t_Filtre_Avance; }
            set { t_Filtre_Avance = value; }
        }

        /// <summary>
        /// Gets ou sets - "Text_Aucun".
        /// </summary>
        public string Text_Aucun
        {
            get { return t_Text_Aucun; }
            set { t_Text_Aucun = value; }
        }

        /// <summary>
        /// Gets ou sets - "Text_Inconnu".
        /// </summary>
        public string Text_Inconnu
        {
            get { return t_Text_Inconnu; }
            set { t_Text_Inconnu = value; }
        }

        /// <summary>
        /// Gets ou sets - "Text_NonRenseigne".
        /// </summary>
        public string Text_NonRenseigne
        {
            get { return t_Text_NonRenseigne; }
            set { t_Text_NonRenseigne = value; }
        }

        /// <summary>
        /// Gets ou sets - "Text_NonCloture".
        /// </summary>
        public string Text_NonCloture
        {
            get { return t_Text_NonCloture; }
            set { t_Text_NonCloture = value; }
        }

        /// <summary>
        /// Gets ou sets - "Text_Groupe".
        /// </summary>
        public string Text_Groupe
        {
            get { return t_Text_Groupe; }
            set { t_Text_Groupe = value; }
        }

        /// <summary>
        /// Gets ou sets - "ListeCat".
        /// </summary>
        public List<string> ListeCat
        {
            get { return _ListeCat; }
            set { _ListeCat = value; }
        }

        /// <summary>
        /// Gets ou sets - "ListeCatFilter".
        /// </summary>
        public List<string> ListeCatFilter
        {
            get { return _ListeCatFilter; }
            set { _ListeCatFilter = value; }
        }

        /// <summary>
        /// Gets ou sets - "dt_MesureSelectFull".
        /// </summary>
        public dsCubeConfig.dtCubeMesureSelectDataTable dt_MesureSelectFull
        {
            get { return _dt_MesureSelectFull; }
            set { _dt_MesureSelectFull = value; }
        }

        #region Particularités

        /// <summary>
        /// Créer la table temporaire pour les données externes "tmp_Donnnees_Externe".
        /// </summary>
        public void Creer_Table_Temporaire_Donnees_Externes(DataSet ds_ext, string p_TempTableName)
        {
            f_Raz_Result();

            // Crée la table temporaire, insère les données dans la table.
            oBulkCopy = _oDataObjectProvider.NewBulkCopy();
            oBulkCopy.BatchSize = 1000;
            oBulkCopy.TimeOut = 180;

            if (!oBulkCopy.Write_New_dbTempTable(ds_ext.Tables[0], p_TempTableName))
                f_Throw_Error(oBulkCopy.ErrorMsg, "", "", "");
        }

        /// <summary>
        /// Restreint les données de la table temporaire des données externes par une vue.
        /// </summary>
        public bool Restreindre_Table_Temporaire_Donnees_Externes(string p_Select_Restriction)
        {
            f_Raz_Result();
            if (String.IsNullOrWhiteSpace(p_Select_Restriction))
                return true;

            var oDC = _oDataObjectProvider.NewDataCommand();
            oDC.CommandText = "create view _v_View_Table_Externe_Restreint as select * from " + oBulkCopy.dbTempTableName;
            oDC.CommandText += " where " + p_Select_Restriction + " ";
            _LastRequest = oDC.CommandText;

            if( !oDC.ExecuteScalar())
            {
                _ErrorMsg = oDC.ErrorMsg;
                return false;
            }
            return true;
        }

        /// <summary>
        /// Debug : Remplit le DataSet avec les données de sa première table.
        /// </summary>
        public void Debug_Fill_Table_Temporaire_Donnees_Externes(DataSet ds_ext)
        {
            var da = _oDataObjectProvider.NewGenericFillAdapter(ds_ext.Tables[0]);
            da.Fill(ds_ext);
        }

        /// <summary>
        /// Détruire la table temporaire  "tmp_Donnnees_Externe".
        /// </summary>
        public void Detruire_Table_Temporaire()
        {
            if (oBulkCopy != null)
            {
                oBulkCopy.Drop_dbTempTable();
            }
        }

        /// <summary>
        /// Calcul les données externes, les fusionnes dans le datamart.
        /// </summary>
        public void Push_Measures_in_Datamart(ref claXMLCubeExternaldata p_oDatamart_XML, string p_column_cle_push, List<string> p_liste_cat)
        {
            // Raz les erreurs.
            f_Raz_Result();

            // S'il n'existe pas de column_cle_push, on n'ira pas plus loin.
            if (!p_oDatamart_XML.Schema.ContainsCategorie(p_column_cle_push))
                return;

            // Ajoute les colonnes manquantes
            foreach (string t_Categorie in p_liste_cat)
                if (!p_oDatamart_XML.Schema.ContainsCategorie(t_Categorie))
                    p_oDatamart_XML.Schema.AddCategorie(t_Categorie);

            // Récupère la primary key de la table (une seule)
            bool b_Flag_NewId = false;
            string t_PrimaryKey = oSchemaBase.Get_PrimaryKeyTable(t_NomTableBase, ref b_Flag_NewId);

            string t_Parametre = "@p" + t_PrimaryKey;

            // Récupère la une valeur de t_PrimaryKey pour chaque column_cle_push depuis la base de données
            var Dict_Cle_Primaire = Get_Dic_Cle_Primaire_By_Cle_Push(p_column_cle_push, t_PrimaryKey);

            // Récupère les mises à jour via push_key
            var da_C2 = _oDataObjectProvider.NewFillAdapter();
            da_C2.SelectText = "select " + p_column_cle_push;

            foreach (string t_Cat in p_liste_cat)
            {
                if (t_Cat == "EXT_level_5")
                    da_C2.SelectText += ", COALESCE(dbo.NomDepartementRegionCommuneGIP(EXT_level_5),-1) as " + t_Cat;
                else
                    da_C2.SelectText += ", " + t_Cat;
            }
            da_C2.SelectText += " from " + t_NomTableBase + " where 1 = 1";
            if (p_liste_cat.Contains("EXT_level_5")) da_C2.SelectText += " and EXT_level_5 is not null";
            da_C2.SelectText += " and StatutId=" + _Id_env.ToString();
            da_C2.SelectText += " and " + t_PrimaryKey + " = " + t_Parametre;

            da_C2.AddSelectParameter(t_Parametre, t_PrimaryKey, eDataType.Integer, false);
            da_C2.AddTableMappings(t_NomTableBase);

            p_oDatamart_XML.Sort(p_column_cle_push);

            string t_ValeurCourante = "";
            DataRow dr_temp = null;

            // Mets à jour la table des catégories.
            foreach (claXMLCubeExternaldataRow dr in p_oDatamart_XML.Lignes)
            {
                // Recherche Filtres : On ne modifie que les categories de la catégorie p_column_cle_push recherché.
                claXMLCubeExternaldataRowCat xdrCat = dr.FindCategorie(p_column_cle_push);
                if (xdrCat.Code != t_ValeurCourante)
                {
                    t_ValeurCourante = xdrCat.Code;
                    dr_temp = null;

                    if (Dict_Cle_Primaire.ContainsKey(t_ValeurCourante))
                    {
                        string t_ParametreValeur = Dict_Cle_Primaire[t_ValeurCourante];

                        var ds_Temp = new DataSet();
                        da_C2.set_SelectParameters(t_Parametre, t_ParametreValeur);

                        if (!da_C2.Fill(ds_Temp))
                            f_Throw_Error(da_C2.ErrorMsg, da_C2.SelectText, "Lecture des catégories impossible pour la clé", xdrCat.Code);

                        if (ds_Temp.Tables[0].Rows.Count > 0)
                            dr_temp = ds_Temp.Tables[0].Rows[0];
                    }
                }

                // Remplir avec données SQL
                if (dr_temp != null)
                {
                    if ((string)dr_temp[p_column_cle_push] == xdrCat.Code)
                    {
                        // Seules les catégories vides ou inconnues sont mises à jour.
                        foreach (string t_Categorie in p_liste_cat)
                        {
                            xdrCat = dr.FindCategorie(t_Categorie);
                            if (!String.IsNullOrWhiteSpace(xdrCat.Code) && xdrCat.Code != "-1")
                                continue;
                            if (!Convert.IsDBNull(dr_temp[t_Categorie]))
                                xdrCat.Code = dr_temp[t_Categorie].ToString();
                        }
                    }
                }
            }
        }
        #endregion

        #region SQLE - Executer le requete dans la base de données.

        /// <summary>
        /// Insère le résultat dans une table temporaire et renvoie la table.
        /// La requête est construite grâce aux paramètres fourni.
        /// </summary>
        public void Fill_Cube(DataSet ds, eDemandeRequeteSQL p_Demande_Requete)
        {
            // Construire la requete
            f_Raz_Result();
            SQLE_OrderBy = "";

            f_Construire_SQL_Extraction_db(p_Demande_Requete);

            if (_bCalcul_Fusionner_Magasin_Externe)
            {
                f_Construire_SQL_Extraction_Externe();
            }
            f_Remplir_DataSet_Cube(ds, p_Demande_Requete);
        }

        /// <summary>
        /// Construit les différentes parties de la requête d'extraction depuis la base de données.
        /// </summary>
        public void f_Construire_SQL_Extraction_db(eDemandeRequeteSQL p_Demande_Requete)
        {
            string t_Where_Filtre_Avance = "";

            SQLE_Select_Mesures = "";
            SQLE_GroupBy = "";
            SQLE_Where = "";
            SQLE_From = "";
            SQLE_Where_Temp = "";

            // Mesures selon le type de cube
            if (drCubeInfoRow.TypeCube == Convert.ToInt16(eTypeCube.Specifique))
                f_Construire_SQL_Mesures_Specifiques();
            else
                f_Construire_SQL_Mesures();

            f_Construire_SQL_Jointures();

            f_Construire_SQL_Select(p_Demande_Requete);
            f_Construire_SQL_From(p_Demande_Requete);
            f_Construire_SQL_GroupBy(p_Demande_Requete, false);

            SQLE_Select_Mesures = f_Nettoyer_SQL(SQLE_Select_Mesures);
            SQLE_GroupBy = SQLE_Calcul_Mesures + ", " + f_Nettoyer_SQL(SQLE_GroupBy);
            SQLE_From = f_Nettoyer_SQL(SQLE_From);

            // Filtres
            SQLE_Where = " where StatutId=" + _Id_env.ToString();
            SQLE_Where += oDateFactory.Construire_SQL_Where_Axe_Temporel();
            SQLE_Where += f_Condition_SQL(t_Filtre_Specifique);

            if (!String.IsNullOrWhiteSpace(t_Filtre_Selection))
            {
                t_Filtre_Selection = f_Remplacer_Variables_Filtre(t_Filtre_Selection, oDateFactory.NomSQL_AxeTemporel, t_NomMesureDefaut);
                SQLE_Where += f_Condition_SQL(t_Filtre_Selection);
            }

            if (!String.IsNullOrWhiteSpace(t_Filtre_Avance))
            {
                t_Filtre_Avance = f_Remplacer_Variables_Filtre(t_Filtre_Avance, oDateFactory.NomSQL_AxeTemporel, t_NomMesureDefaut);
                f_Separer_Filtre_Avance(t_Filtre_Avance, ref t_Where_Filtre_Avance, ref SQLE_Where_Temp);
                SQLE_Where += f_Condition_SQL(t_Where_Filtre_Avance);
            }

            f_Finaliser_SQL_Extraction(p_Demande_Requete);
        }

        #endregion


    }
}
