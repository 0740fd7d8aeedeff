using System;
using System.Collections.Generic;
using System.Data;
using CalreVo.Data;
using ReflexClient.Common;

namespace ReflexClient.DataLayer
{
    /// <summary>
    /// Construction de la requête d'extraction du cube à partir de son schéma (dtCubeChamp), de ses catégories (ListeCat),
    /// de ses mesures (dt_MesureSelectFull), de l'axe temporel (DateFactory) et des filtres.
    /// </summary>
    public partial class claDataCubeExtractor : claDataAccess4
    {
        private const string SQLE_Alias_Cube = "Cube";
        // Valeur par défaut de dtCubeChamp.TextNull : pas de texte pour les valeurs absentes
        private const string C_TextNull_Vide = "abTxt_Empty";

        private string SQLE_From_Base = "";
        private string SQLE_Requete = "";
        private bool _bExtraction_Externe;

        #region Schéma

        /// <summary>
        /// Tables de dimension spéciales du cube : jointures déclarées par le schéma (HS_SQLJoin), par alias.
        /// </summary>
        private void Get_Special_Dimension_Tables()
        {
            arl_Jointure_Temp.Clear();
            foreach (dsCubeSchema.dtCubeChampRow champ in _dsCubeSchema.dtCubeChamp.Rows)
            {
                string t_Alias = Texte(champ, "JoinAlias");
                if (Texte(champ, "HS_SQLJoin").Length > 0 && t_Alias.Length > 0 && !arl_Jointure_Temp.Contains(t_Alias))
                    arl_Jointure_Temp.Add(t_Alias);
            }
        }

        private static string Texte(DataRow p_Row, string p_Colonne)
        {
            if (!p_Row.Table.Columns.Contains(p_Colonne) || p_Row.IsNull(p_Colonne))
                return "";
            return p_Row[p_Colonne].ToString().Trim();
        }

        /// <summary>
        /// Expression SQL d'un champ du cube : sa sélection SQL, sinon la colonne de sa table de jointure ou du cube.
        /// </summary>
        private string f_Expression_Champ(dsCubeSchema.dtCubeChampRow p_Champ)
        {
            string t_Select = Texte(p_Champ, "Cube_SQLSelect");
            if (t_Select.Length > 0)
                return "(" + t_Select + ")";
            string t_Alias = Texte(p_Champ, "JoinAlias");
            return (t_Alias.Length > 0 ? t_Alias : SQLE_Alias_Cube) + "." + p_Champ.FieldName;
        }

        private void f_Ajouter_Jointure(dsCubeSchema.dtCubeChampRow p_Champ)
        {
            string t_Join = Texte(p_Champ, "HS_SQLJoin");
            if (t_Join.Length > 0 && !arl_Jointure.Contains(t_Join))
                arl_Jointure.Add(t_Join);
        }

        #endregion

        #region Parties de la requête

        /// <summary>
        /// Mesures sélectionnées, sommées par catégorie ; l'axe temporel du cube est toujours calculé.
        /// Une mesure (FieldName_Typ) peut être restreinte par son générateur (FieldName_Gen) ; les mesures calculées par le cube sont laissées au cube.
        /// </summary>
        private void f_Construire_SQL_Mesures()
        {
            f_Construire_SQL_Axe_Temporel();
            foreach (DataRow mesure in f_Liste_Mesures())
            {
                string t_Expression = f_Expression_Champ(_dsCubeSchema.dtCubeChamp.FindByFieldName(Texte(mesure, "FieldName_Typ")));
                var generateur = _dsCubeSchema.dtCubeChamp.FindByFieldName(Texte(mesure, "FieldName_Gen"));
                if (generateur != null)
                    t_Expression = "CASE WHEN " + f_Expression_Champ(generateur) + " THEN " + t_Expression + " ELSE 0 END";
                SQLE_Select_Mesures += "SUM(" + t_Expression + ") AS [" + Texte(mesure, "CubeName") + "], ";
            }
        }

        /// <summary>
        /// Cube spécifique : les mesures portent déjà leur calcul, elles sont prises telles quelles.
        /// </summary>
        private void f_Construire_SQL_Mesures_Specifiques()
        {
            f_Construire_SQL_Axe_Temporel();
            foreach (DataRow mesure in f_Liste_Mesures())
                SQLE_Select_Mesures += f_Expression_Champ(_dsCubeSchema.dtCubeChamp.FindByFieldName(Texte(mesure, "FieldName_Typ"))) + " AS [" + Texte(mesure, "CubeName") + "], ";
        }

        private void f_Construire_SQL_Axe_Temporel()
        {
            SQLE_Calcul_Mesures = "";
            if (oDateFactory.Criteres == null || String.IsNullOrWhiteSpace(oDateFactory.Criteres.NomChamp_AxeTemporel))
                return;

            Preparation_Of_AxeTemporel_SQL_Instructions();
            if (oDateFactory.NomSQL_AxeTemporel.Length > 0)
                SQLE_Calcul_Mesures = oDateFactory.NomSQL_AxeTemporel;
        }

        /// <summary>
        /// Mesures sélectionnées dont la mesure de base est un champ du cube, hors mesures calculées.
        /// </summary>
        private List<DataRow> f_Liste_Mesures()
        {
            var t_Liste = new List<DataRow>();
            if (_dt_MesureSelectFull == null)
                return t_Liste;
            foreach (DataRow mesure in _dt_MesureSelectFull.Rows)
            {
                if (mesure.RowState == DataRowState.Deleted || Texte(mesure, "IsCalc_Main") == bool.TrueString)
                    continue;
                if (_dsCubeSchema.dtCubeChamp.FindByFieldName(Texte(mesure, "FieldName_Typ")) != null && Texte(mesure, "CubeName").Length > 0)
                    t_Liste.Add(mesure);
            }
            return t_Liste;
        }

        /// <summary>
        /// Jointures vers les tables de dimension des catégories et des mesures.
        /// </summary>
        private void f_Construire_SQL_Jointures()
        {
            arl_Jointure.Clear();
            foreach (string t_Categorie in _ListeCat)
            {
                var champ = _dsCubeSchema.dtCubeChamp.FindByFieldName(t_Categorie);
                if (champ != null)
                    f_Ajouter_Jointure(champ);
            }
            foreach (DataRow mesure in f_Liste_Mesures())
            {
                f_Ajouter_Jointure(_dsCubeSchema.dtCubeChamp.FindByFieldName(Texte(mesure, "FieldName_Typ")));
                var generateur = _dsCubeSchema.dtCubeChamp.FindByFieldName(Texte(mesure, "FieldName_Gen"));
                if (generateur != null)
                    f_Ajouter_Jointure(generateur);
            }
        }

        /// <summary>
        /// Catégories et axe temporel ajoutés aux mesures de la sélection.
        /// </summary>
        private void f_Construire_SQL_Select(eDemandeRequeteSQL p_Demande_Requete)
        {
            string t_Categories = "";
            foreach (string t_Categorie in _ListeCat)
            {
                var champ = _dsCubeSchema.dtCubeChamp.FindByFieldName(t_Categorie);
                if (champ == null)
                    continue;
                string t_Special = Texte(champ, "HS_SQLSelect");
                if (t_Special.Length > 0)
                {
                    t_Categories += t_Special.TrimEnd(' ', ',') + ", ";
                    continue;
                }
                string t_Expression = f_Expression_Champ(champ);
                string t_TextNull = Texte(champ, "TextNull");
                if (t_TextNull.Length > 0 && t_TextNull != C_TextNull_Vide)
                    t_Expression = "ISNULL(" + t_Expression + ", '" + t_TextNull.Replace("'", "''") + "')";
                t_Categories += t_Expression + " AS [" + champ.FieldName + "], ";
            }
            if (SQLE_Calcul_Mesures.Length > 0)
                t_Categories += SQLE_Calcul_Mesures + " AS [" + oDateFactory.Criteres.NomChamp_AxeTemporel + "], ";
            SQLE_Select_Mesures = t_Categories + SQLE_Select_Mesures;
        }

        /// <summary>
        /// Table du cube (ou des données externes) et ses jointures.
        /// </summary>
        private void f_Construire_SQL_From(eDemandeRequeteSQL p_Demande_Requete)
        {
            SQLE_From_Base = (_bExtraction_Externe ? t_TempTableName : t_NomTableBase) + " " + SQLE_Alias_Cube;
            foreach (string t_Join in arl_Jointure)
                SQLE_From += " " + t_Join;
        }

        private void f_Construire_SQL_GroupBy(eDemandeRequeteSQL p_Demande_Requete, bool p_AvecAxeTemporel)
        {
            foreach (string t_Categorie in _ListeCat)
            {
                var champ = _dsCubeSchema.dtCubeChamp.FindByFieldName(t_Categorie);
                if (champ == null)
                    continue;
                string t_Special = Texte(champ, "HS_SQLGroupBy");
                SQLE_GroupBy += (t_Special.Length > 0 ? t_Special.TrimEnd(' ', ',') : f_Expression_Champ(champ)) + ", ";
            }
            if (p_AvecAxeTemporel && SQLE_Calcul_Mesures.Length > 0)
                SQLE_GroupBy += SQLE_Calcul_Mesures;
        }

        /// <summary>
        /// Retire les séparateurs (espaces, virgules) en début et en fin de liste.
        /// </summary>
        private string f_Nettoyer_SQL(string p_Liste)
        {
            return (p_Liste ?? "").Trim(' ', ',', '\r', '\n', '\t');
        }

        private string f_Condition_SQL(string p_Condition)
        {
            if (String.IsNullOrWhiteSpace(p_Condition))
                return "";
            return " AND (" + p_Condition.Trim() + ")";
        }

        /// <summary>
        /// Remplace dans un filtre l'axe temporel {AXE_TEMPOREL}, la mesure par défaut {MESURE}, les champs [Champ] et les mots clés dates.
        /// </summary>
        private string f_Remplacer_Variables_Filtre(string p_Filtre, string p_NomAxeTemporel, string p_NomMesureDefaut)
        {
            string t_Filtre = p_Filtre.Replace("{AXE_TEMPOREL}", p_NomAxeTemporel ?? "");
            t_Filtre = t_Filtre.Replace("{MESURE}", p_NomMesureDefaut ?? "");
            t_Filtre = Remplacer_ChampsCube_HorsTexte(t_Filtre, false);
            return Remplacer_MotsClesDates_SQL(t_Filtre);
        }

        /// <summary>
        /// Sépare le filtre avancé : les conditions portant sur une somme vont dans le HAVING, les autres dans le WHERE.
        /// </summary>
        private void f_Separer_Filtre_Avance(string p_Filtre_Avance, ref string r_Where, ref string r_Having)
        {
            foreach (string t_Ligne in p_Filtre_Avance.Split(new[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries))
            {
                string t_Condition = t_Ligne.Trim();
                if (t_Condition.Length == 0)
                    continue;
                if (t_Condition.IndexOf("SUM(", StringComparison.OrdinalIgnoreCase) >= 0)
                    r_Having += (r_Having.Length > 0 ? " AND " : "") + "(" + t_Condition + ")";
                else
                    r_Where += (r_Where.Length > 0 ? " AND " : "") + "(" + t_Condition + ")";
            }
        }

        /// <summary>
        /// Assemble la requête selon la demande : comptage des lignes ou extraction.
        /// </summary>
        private void f_Finaliser_SQL_Extraction(eDemandeRequeteSQL p_Demande_Requete)
        {
            string t_GroupBy = f_Nettoyer_SQL(SQLE_GroupBy);
            string t_From = f_Nettoyer_SQL(SQLE_From);
            string t_Requete = "SELECT " + SQLE_Select_Mesures + " FROM " + SQLE_From_Base + (t_From.Length > 0 ? " " + t_From : "") + SQLE_Where;
            if (t_GroupBy.Length > 0)
                t_Requete += " GROUP BY " + t_GroupBy;
            if (SQLE_Where_Temp.Length > 0)
                t_Requete += " HAVING " + SQLE_Where_Temp;
            if (p_Demande_Requete == eDemandeRequeteSQL.ComptageOuTest)
                t_Requete = "SELECT COUNT(*) FROM (" + t_Requete + ") T";
            else if (SQLE_OrderBy.Length > 0)
                t_Requete += " ORDER BY " + SQLE_OrderBy;
            SQLE_Requete = t_Requete;
            _LastRequest = t_Requete;
        }

        #endregion

        #region Exécution

        /// <summary>
        /// Exécute la requête construite : dans le DataSet, ou en comptage quand il n'y a pas de DataSet.
        /// </summary>
        private void f_Remplir_DataSet_Cube(DataSet ds, eDemandeRequeteSQL p_Demande_Requete)
        {
            f_Executer_Requete(ds, ds == null || p_Demande_Requete == eDemandeRequeteSQL.ComptageOuTest);
        }

        private void f_ListParam_Remplir_DataSet(DataSet ds, eDemandeRequeteSQL p_Demande_Requete)
        {
            f_ListParam_Fill_New_SQL(p_Demande_Requete);
            _LastRequest = SQLE_Requete;
            f_Executer_Requete(ds, ds == null || p_Demande_Requete == eDemandeRequeteSQL.ComptageOuTest || p_Demande_Requete == eDemandeRequeteSQL.NumLignesTotales_Query);
        }

        private void f_Executer_Requete(DataSet ds, bool p_Comptage)
        {
            if (p_Comptage)
            {
                claDataCommand oCommande = _oDataObjectProvider.NewDataCommand();
                oCommande.CommandText = SQLE_Requete;
                if (!oCommande.ExecuteScalar())
                    f_Throw_Error(oCommande.ErrorMsg, SQLE_Requete, "Comptage des lignes du cube", "");
                _Result_Count = oCommande.NotFound || Convert.IsDBNull(oCommande.Result) ? 0 : Convert.ToInt32(oCommande.Result);
                return;
            }

            claDataAdapter oAdapter = _oDataObjectProvider.NewFillAdapter();
            oAdapter.SelectText = SQLE_Requete;
            oAdapter.AddTableMappings("TabCube");
            if (!oAdapter.Fill(ds))
                f_Throw_Error(oAdapter.ErrorMsg, SQLE_Requete, "Extraction des données du cube", "");
        }

        /// <summary>
        /// Pour chaque valeur de la clé de poussée, une clé primaire de la table du cube.
        /// </summary>
        private Dictionary<string, string> Get_Dic_Cle_Primaire_By_Cle_Push(string p_column_cle_push, string p_PrimaryKey)
        {
            var t_Dictionnaire = new Dictionary<string, string>();
            var da = _oDataObjectProvider.NewFillAdapter();
            var ds = new DataSet();

            da.SelectText = "select " + p_column_cle_push + ", min(" + p_PrimaryKey + ") from " + t_NomTableBase
                + " where StatutId = @StatutId group by " + p_column_cle_push;
            da.AddSelectParameter("@StatutId", "StatutId", eDataType.Integer, false);
            da.set_SelectParameters("@StatutId", _Id_env);
            da.AddTableMappings(t_NomTableBase);
            if (!da.Fill(ds))
                f_Throw_Error(da.ErrorMsg, da.SelectText, "Lecture des clés primaires par clé de poussée", p_column_cle_push);

            foreach (DataRow dr in ds.Tables[0].Rows)
                if (!dr.IsNull(0) && !dr.IsNull(1))
                    t_Dictionnaire[dr[0].ToString()] = dr[1].ToString();
            return t_Dictionnaire;
        }

        #endregion

        /// <summary>
        /// Construit la requête d'extraction des données externes (table temporaire), sur les mêmes catégories et mesures.
        /// </summary>
        public void f_Construire_SQL_Extraction_Externe()
        {
            string t_Where_Filtre_Avance = "";

            SQLE_Select_Mesures = "";
            SQLE_From = "";
            SQLE_Where = "";
            SQLE_GroupBy = "";
            SQLE_Where_Temp = "";

            if (drCubeInfoRow.TypeCube == Convert.ToInt16(eTypeCube.Specifique))
                f_Construire_SQL_Mesures_Specifiques();
            else
                f_Construire_SQL_Mesures();

            f_Construire_SQL_Jointures();

            _bExtraction_Externe = true;
            f_Construire_SQL_Select(eDemandeRequeteSQL.Standard);
            f_Construire_SQL_From(eDemandeRequeteSQL.Standard);
            f_Construire_SQL_GroupBy(eDemandeRequeteSQL.Standard, true);
            _bExtraction_Externe = false;

            SQLE_Select_Mesures = f_Nettoyer_SQL(SQLE_Select_Mesures);
            SQLE_GroupBy = f_Nettoyer_SQL(SQLE_GroupBy);

            SQLE_Where = " where StatutId=" + _Id_env.ToString();
            SQLE_Where += oDateFactory.Construire_SQL_Where_Axe_Temporel();

            if (!String.IsNullOrWhiteSpace(t_Filtre_Selection))
                SQLE_Where += f_Condition_SQL(t_Filtre_Selection);

            if (!String.IsNullOrWhiteSpace(t_Filtre_Avance))
            {
                f_Separer_Filtre_Avance(t_Filtre_Avance, ref t_Where_Filtre_Avance, ref SQLE_Where_Temp);
                SQLE_Where += f_Condition_SQL(t_Where_Filtre_Avance);
            }

            f_Finaliser_SQL_Extraction(eDemandeRequeteSQL.Standard);
        }
    }
}
