/*
 * Reads and saves a typed dataset of an opportunity's sales steps and the step lines of sales
 * scenarios. The constructor builds two reusable adapters once. One reads a single
 * crmd_opport_etape row by id and writes it back; the other writes and deletes crmp_scenario_det
 * rows keyed by scenario and step. The remaining reads run their own SQL through the base helpers
 * fa_Remplir and fa_Remplir_Detail, passing named, typed parameter tuples. Each public method
 * first clears the previous result with f_Raz_Result.
 */
using System;
using System.Data;
using CalreVo.Data;
using ReflexClient.Common;

namespace ReflexClient.DataLayer
{
    // Accès aux étapes de vente d'une opportunité (crmd_opport_etape) et aux étapes de chaque scénario de vente (crmp_scenario_det).
    public class claDataOpportEtape : claDataAccess4
    {
        /// <summary>
        /// Single-row adapter for crmd_opport_etape: it selects by id_opport_etape, inserts and
        /// updates. It is shared by Fill_Detail_opport_etape and Update_Detail_opport_etape.
        /// </summary>
        private claDataAdapter _oDA_Detail;
        /// <summary>
        /// Adapter used only by Update_Liste_ScenarioDet to write and delete scenario lines; no
        /// select text is set on it.
        /// </summary>
        private claDataAdapter _oDA_ScenarioDet;

        // Étapes d'une opportunité avec leur libellé, dans l'ordre des étapes.
        private const string c_Select_Liste = "SELECT oe.id_opport_etape, oe.id_etape_vente, e.lib_etape_vente, oe.date_deb_etape, oe.memo_etape"
            + " FROM crmd_opport_etape oe INNER JOIN crmp_etape_vente e ON e.id_etape_vente = oe.id_etape_vente";

        /// <summary>
        /// Both adapters are built here, so an instance can fill or save as soon as it exists.
        /// </summary>
        public claDataOpportEtape(byte p_Id_env, claDataBaseReflex p_Base)
            : base(p_Id_env, p_Base)
        {
            Construire_SQL_Ligne_Detail();
            Construire_SQL_ScenarioDet();
        }

        private void Construire_SQL_Ligne_Detail()
        {
            // The typed table only provides column definitions for the parameters; it is never
            // filled.
            dsOpportEtape0.crmd_opport_etapeDataTable dt = new dsOpportEtape0.crmd_opport_etapeDataTable();
            // These three columns are registered only as insert parameters. The loop below leaves
            // them out of the write parameters, so the key, environment and parent opportunity are
            // supplied when the row is created.
            DataColumn[] l_Insertion = { dt.id_opport_etapeColumn, dt.id_envColumn, dt.id_opportColumn };

            _oDA_Detail = _oDataObjectProvider.NewDataAdapter();
            _oDA_Detail.AddTableMappings("crmd_opport_etape");
            _oDA_Detail.AddSelectParameter(dt.id_opport_etapeColumn, false);
            _oDA_Detail.SelectText = "SELECT * FROM crmd_opport_etape WHERE id_opport_etape = @id_opport_etape";
            foreach (DataColumn col in dt.Columns)
            {
                // IndexOf compares column references. This works only because l_Insertion holds
                // columns of this same dt instance.
                if (Array.IndexOf(l_Insertion, col) < 0) _oDA_Detail.AddWriteParameter(col, false);
            }
            foreach (DataColumn col in l_Insertion) _oDA_Detail.AddInsertParameter(col, false);
            // The row to write is located by its id_opport_etape key alone.
            _oDA_Detail.AddWhereParameter(dt.id_opport_etapeColumn, false);
            // Called after all parameters are registered, since the write commands are generated
            // from them.
            _oDA_Detail.BuildWriteCommands();
        }

        // Les étapes d'un scénario : une ligne par (scénario, étape), l'étape et son ordre modifiables.
        private void Construire_SQL_ScenarioDet()
        {
            // As above, this table instance only supplies columns.
            dsScenarioDet1.crmp_scenario_detDataTable dt = new dsScenarioDet1.crmp_scenario_detDataTable();

            _oDA_ScenarioDet = _oDataObjectProvider.NewDataAdapter();
            _oDA_ScenarioDet.AddTableMappings("crmp_scenario_det");
            // Environment and scenario are given only at insert. The step and its order are write
            // parameters and can change afterwards.
            _oDA_ScenarioDet.AddInsertParameter(dt.id_envColumn, false);
            _oDA_ScenarioDet.AddInsertParameter(dt.id_scenario_venteColumn, false);
            _oDA_ScenarioDet.AddWriteParameter(dt.id_etape_venteColumn, false);
            _oDA_ScenarioDet.AddWriteParameter(dt.num_ordreColumn, false);
            // A line is found by scenario and step. The @w_ names keep the key's id_etape_vente
            // apart from the write parameter of the same column, which an update may change.
            _oDA_ScenarioDet.AddWhereParameter("@w_id_scenario_vente", "id_scenario_vente", eDataType.Tinyint, true);
            _oDA_ScenarioDet.AddWhereParameter("@w_id_etape_vente", "id_etape_vente", eDataType.Integer, true);
            _oDA_ScenarioDet.BuildWriteCommands();
            // A delete command is built too, so lines removed from the dataset are deleted when it
            // is saved.
            _oDA_ScenarioDet.BuildDeleteCommand();
        }

        #region Étapes d'une opportunité

        /// <summary>
        /// Loads the one step line with that id into ds. On failure it logs the select text and the
        /// id, then returns false.
        /// </summary>
        public bool Fill_Detail_opport_etape(dsOpportEtape0 ds, int p_id_opport_etape)
        {
            f_Raz_Result();
            _oDA_Detail.set_SelectParameters("@id_opport_etape", p_id_opport_etape);
            if (_oDA_Detail.Fill(ds)) return true;
            f_Catch_Error(_oDA_Detail.ErrorMsg, _oDA_Detail.SelectText, "Fill_Detail_opport_etape", p_id_opport_etape.ToString());
            return false;
        }

        /// <summary>L'étape d'une opportunité pour une étape de vente.</summary>
        public bool Fill_Detail_opport_etape_By_id_etape_vente(dsOpportEtape0 ds, int p_id_etape_vente, int p_id_opport)
        {
            f_Raz_Result();
            // The pair (step, opportunity) picks the opportunity's line for that step. The step id
            // is what gets logged on error.
            return fa_Remplir_Detail(ds, "Fill_Detail_opport_etape_By_id_etape_vente", p_id_etape_vente.ToString(),
                "SELECT * FROM crmd_opport_etape WHERE id_etape_vente = @id_etape_vente AND id_opport = @id_opport", "crmd_opport_etape",
                ("@id_etape_vente", eDataType.Integer, p_id_etape_vente), ("@id_opport", eDataType.Integer, p_id_opport));
        }

        /// <summary>L'étape en cours la plus avancée (dans l'ordre des étapes) d'une opportunité.</summary>
        public bool Fill_Detail_Etape_Max(dsOpportEtape0 ds, int p_id_opport)
        {
            f_Raz_Result();
            // Only started steps (date_deb_etape set) count, and TOP 1 with num_ordre DESC keeps
            // the latest. Example: with steps ordered 1, 2 and 3 where step 3 has no start date,
            // the result is step 2.
            return fa_Remplir_Detail(ds, "Fill_Detail_Etape_Max", p_id_opport.ToString(),
                "SELECT TOP 1 oe.* FROM crmd_opport_etape oe INNER JOIN crmp_etape_vente e ON e.id_etape_vente = oe.id_etape_vente"
                + " WHERE oe.id_opport = @id_opport AND oe.date_deb_etape IS NOT NULL ORDER BY e.num_ordre DESC", "crmd_opport_etape",
                ("@id_opport", eDataType.Integer, p_id_opport));
        }

        /// <summary>L'étape de l'opportunité qui est son étape courante.</summary>
        public bool Fill_Detail_Etape_courante(dsOpportEtape1 ds, int p_id_opport)
        {
            f_Raz_Result();
            // The join to crmd_opport_info keeps only the line whose step equals the opportunity's
            // id_etape_courante. If that step has no line, the table stays empty.
            return fa_Remplir_Detail(ds, "Fill_Detail_Etape_courante", p_id_opport.ToString(),
                c_Select_Liste + " INNER JOIN crmd_opport_info o ON o.id_opport = oe.id_opport AND o.id_etape_courante = oe.id_etape_vente"
                + " WHERE oe.id_opport = @id_opport", "crmd_opport_etape",
                ("@id_opport", eDataType.Integer, p_id_opport));
        }

        /// <summary>Les étapes de vente d'un scénario (sans étape d'opportunité).</summary>
        public void Fill_Liste_Etape_vente(dsOpportEtape1 ds, int p_id_scenario_vente)
        {
            f_Raz_Result();
            // Rows go into the crmd_opport_etape table of dsOpportEtape1 with only the step id and
            // label filled, sorted by the steps' global num_ordre.
            fa_Remplir(ds, "Fill_Liste_Etape_vente",
                "SELECT e.id_etape_vente, e.lib_etape_vente FROM crmp_scenario_det d INNER JOIN crmp_etape_vente e ON e.id_etape_vente = d.id_etape_vente"
                + " WHERE d.id_scenario_vente = @id_scenario_vente ORDER BY e.num_ordre", "crmd_opport_etape",
                ("@id_scenario_vente", eDataType.Tinyint, p_id_scenario_vente));
        }

        public void Fill_Liste_Opport_etape(dsOpportEtape1 ds, int p_id_opport)
        {
            f_Raz_Result();
            // The shared column list plus a filter on the opportunity, sorted by step order rather
            // than by start date.
            fa_Remplir(ds, "Fill_Liste_Opport_etape", c_Select_Liste + " WHERE oe.id_opport = @id_opport ORDER BY e.num_ordre", "crmd_opport_etape",
                ("@id_opport", eDataType.Integer, p_id_opport));
        }

        public bool Update_Detail_opport_etape(dsOpportEtape0 ds)
        {
            f_Raz_Result();
            if (_oDA_Detail.Update(ds)) return true;
            // The first row's id is read only when that row is not Deleted, because reading
            // current values of a deleted DataRow throws. Otherwise an empty key is logged.
            f_Catch_Error(_oDA_Detail.ErrorMsg, "", "Update_Detail_opport_etape",
                ds.crmd_opport_etape.Count > 0 && ds.crmd_opport_etape[0].RowState != DataRowState.Deleted ? ds.crmd_opport_etape[0].id_opport_etape.ToString() : "");
            return false;
        }

        #endregion

        #region Étapes d'un scénario de vente

        public void Fill_Liste_ScenarioDet_ByScenario(dsScenarioDet1 ds, byte p_id_scenario_vente)
        {
            f_Raz_Result();
            // Sorted by the scenario line's own num_ordre, not the step's global order. The step
            // label is joined in for display.
            fa_Remplir(ds, "Fill_Liste_ScenarioDet_ByScenario",
                "SELECT d.*, e.lib_etape_vente FROM crmp_scenario_det d INNER JOIN crmp_etape_vente e ON e.id_etape_vente = d.id_etape_vente"
                + " WHERE d.id_scenario_vente = @id_scenario_vente ORDER BY d.num_ordre", "crmp_scenario_det",
                ("@id_scenario_vente", eDataType.Tinyint, p_id_scenario_vente));
        }

        /// <summary>
        /// Les étapes de vente actives que le scénario n'a pas encore, plus l'étape d'origine (celle de la ligne modifiée).
        /// </summary>
        public void Fill_Liste_EtapeDispo_ByScenario(dsEtapeVente0 ds, byte p_id_scenario_vente, int p_id_etape_origine)
        {
            f_Raz_Result();
            // Example: the scenario holds steps 3 and 5, and the line being edited is step 5. The
            // result is every active step of the environment except 3, because 5 is added back
            // through @id_etape_origine.
            fa_Remplir(ds, "Fill_Liste_EtapeDispo_ByScenario",
                "SELECT e.* FROM crmp_etape_vente e WHERE e.id_env = @id_env AND e.annule = 0 AND (e.id_etape_vente = @id_etape_origine"
                + " OR e.id_etape_vente NOT IN (SELECT id_etape_vente FROM crmp_scenario_det WHERE id_scenario_vente = @id_scenario_vente))"
                + " ORDER BY e.num_ordre", "crmp_etape_vente",
                ("@id_env", eDataType.Tinyint, _Id_env), ("@id_etape_origine", eDataType.Integer, p_id_etape_origine),
                ("@id_scenario_vente", eDataType.Tinyint, p_id_scenario_vente));
        }

        /// <summary>Enregistre les lignes ajoutées, modifiées et supprimées des étapes d'un scénario.</summary>
        public bool Update_Liste_ScenarioDet(dsScenarioDet1 ds)
        {
            f_Raz_Result();
            // A null dataset counts as success with nothing to save. Otherwise the adapter's
            // added, changed and deleted rows decide the result.
            if (ds == null || _oDA_ScenarioDet.Update(ds)) return true;
            f_Catch_Error(_oDA_ScenarioDet.ErrorMsg, "", "Update_Liste_ScenarioDet", "");
            return false;
        }

        #endregion
    }
}
