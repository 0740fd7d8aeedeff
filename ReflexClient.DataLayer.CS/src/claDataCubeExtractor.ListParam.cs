/*
 * Builds the SQL for list-type cube requests in the shared SQLE_* fields. ListParam_Fill_Cube
 * resets those fields, builds the measure, join and select parts, cleans them, and assembles the
 * WHERE part from the environment id, the temporal axis and both filters before
 * f_ListParam_Remplir_DataSet runs the request. f_ListParam_Fill_New_SQL joins the fragments into
 * SQLE_Requete according to the request kind, and ListParam_Prepare_Rows_And_Columns appends a
 * second statement over the temporary table. The connecting SQL text between the fragments comes
 * from c.ng.
 */
using ReflexClient.Common;
using System;
using System.Data;

namespace ReflexClient.DataLayer
{
    public partial class claDataCubeExtractor : claDataAccess4
    {
        #region Méthodes

        #region Privées

        /// <summary>
        /// Construit la requête SQL
        /// </summary>
        private void f_ListParam_Fill_New_SQL(eDemandeRequeteSQL p_Demande_Requete)
        {
            // ListeChampsALires_Table has no GROUP BY and returns early, so ORDER BY is never
            // added for it; NumLignesTotales_Query starts with different lead text instead of the
            // measure list.
            switch (p_Demande_Requete)
            {
                case eDemandeRequeteSQL.ListeChampsALires_Table:
                    SQLE_Requete = global::c.ng("", 62812) + SQLE_Select_Mesures;
                    SQLE_Requete = SQLE_Requete + global::c.ng("", 59845) + t_NomTableBase + global::c.ng("", 59271);
                    SQLE_Requete += SQLE_From;
                    SQLE_Requete = SQLE_Requete + global::c.ng("", 62150) + SQLE_Where;
                    return;

                case eDemandeRequeteSQL.NumLignesTotales_Query:
                    SQLE_Requete = global::c.ng("", 61839);
                    SQLE_Requete = SQLE_Requete + global::c.ng("", 63458) + t_NomTableBase + global::c.ng("", 59271);
                    SQLE_Requete += SQLE_From;
                    SQLE_Requete = SQLE_Requete + global::c.ng("", 62150) + SQLE_Where;
                    SQLE_Requete = SQLE_Requete + global::c.ng("", 60092) + SQLE_GroupBy;
                    break;

                default:
                    SQLE_Requete = global::c.ng("", 62812) + SQLE_Select_Mesures;
                    SQLE_Requete = SQLE_Requete + global::c.ng("", 59845) + t_NomTableBase + global::c.ng("", 59271);
                    SQLE_Requete += SQLE_From;
                    SQLE_Requete = SQLE_Requete + global::c.ng("", 62150) + SQLE_Where;
                    SQLE_Requete = SQLE_Requete + global::c.ng("", 60092) + SQLE_GroupBy;
                    break;
            }

            // The ORDER BY part is appended only when SQLE_OrderBy is non-empty.
            if (SQLE_OrderBy.Length > 0)
            {
                SQLE_Requete = SQLE_Requete + global::c.ng("", 60445) + SQLE_OrderBy;
            }
        }

        private void ListParam_Prepare_Rows_And_Columns()
        {
            // This appends to the existing SQLE_Requete, so it must run after the main request is
            // built, and t_TempTableName must already be set.
            SQLE_Requete += global::c.ng("", 57930);
            SQLE_Requete = SQLE_Requete + global::c.ng("", 61442) + SQLE_Select_Mesures;
            SQLE_Requete = SQLE_Requete + global::c.ng("", 60491) + t_TempTableName + global::c.ng("", 63604);
            SQLE_Requete += SQLE_From;
            SQLE_Requete = SQLE_Requete + global::c.ng("", 63287) + SQLE_Where;
            SQLE_Requete = SQLE_Requete + global::c.ng("", 59512) + SQLE_GroupBy;

            if (SQLE_OrderBy.Length > 0)
            {
                SQLE_Requete = SQLE_Requete + global::c.ng("", 58799) + SQLE_OrderBy;
            }
        }

        #endregion Privées

        #region Publiques

        public void ListParam_Fill_Cube(DataSet ds, dsListeConfig.dtListeChampDataTable dt_Champs, eDemandeRequeteSQL p_Demande_Requete)
        {
            // The fragments are cleared so that text from an earlier call cannot leak into this
            // request.
            SQLE_Select_Mesures = "";
            SQLE_From = "";
            SQLE_Where = "";
            SQLE_GroupBy = "";
            SQLE_OrderBy = "";

            // Extracteur cubes use the specific measure builder; every other cube type uses the
            // standard one.
            if (drCubeInfoRow.TypeCube != Convert.ToInt16(eTypeCube.Extracteur))
            {
                f_Construire_SQL_Mesures();
            }
            else
            {
                f_Construire_SQL_Mesures_Specifiques();
            }
            f_Construire_SQL_Jointures();

            f_Construire_SQL_Select(p_Demande_Requete);
            SQLE_Select_Mesures = f_Nettoyer_SQL(SQLE_Select_Mesures);
            // SQLE_From_Base always comes before the cleaned join text.
            SQLE_From = SQLE_From_Base + global::c.ng("", 60233) + f_Nettoyer_SQL(SQLE_From);
            SQLE_Where = global::c.ng("", 58657) + _Id_env.ToString();
            SQLE_Where += oDateFactory.Construire_SQL_Where_Axe_Temporel();
            SQLE_Where += f_Condition_SQL(t_Filtre_Specifique);

            // t_Filtre_Selection is overwritten with its variables replaced by the axis field name
            // and the default measure field, so the stored filter no longer holds the
            // placeholders.
            if (!string.IsNullOrEmpty(t_Filtre_Selection.Trim()))
            {
                t_Filtre_Selection = f_Remplacer_Variables_Filtre(t_Filtre_Selection, oDateFactory.Criteres.NomChamp_AxeTemporel, drCubeInfoRow.Def_Measure_FieldName);
                SQLE_Where += f_Condition_SQL(t_Filtre_Selection);
            }

            f_ListParam_Remplir_DataSet(ds, p_Demande_Requete);
        }

        #endregion Publiques

        #endregion Méthodes
    }
}
