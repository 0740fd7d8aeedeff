/*
 * Builds the SQL of the configurable opportunity list from the fields checked in _dt_Champs, then
 * runs it. Each checked field adds a select item to SQLHeader and, where needed, a join to
 * SQLFrom. Some contact joins are first collected in SQLFromGroupe and are added only after the
 * crm_soc1 join. The WHERE clause then combines the environment view, the
 * _ListeParam_InclureAnnules switch, the user's opportunity restriction, the single-opportunity
 * filter set through ListeParam_Id_Opport and the free filter _ListeParam_Filtre. The request kind
 * chooses between a COUNT stored in _Result_Count and a fill of ds, and the final text is kept in
 * _LastRequest.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using ReflexClient.Common;
using CalreVo.Data;
using CalreVo.Kernel;

namespace ReflexClient.DataLayer
{
    public partial class claDataOpport : claDataEntity
    {

        /// <summary>
        /// Colonnes et jointure du centre d'analyse (CDA) numéro p_Numero, quand la liste l'affiche
        /// </summary>
        private void f_Construire_SQL_Cda(ref string p_SQLHeader, ref string p_SQLFrom, short p_Numero)
        {
            // The alias doubles as the field name to test and as the table alias; for p_Numero 2
            // this adds "cda2.ccl_cdpk_cda_libelle as cda2," and a left join of ccl_cdpk_cda cda2
            // on ccl_opport.parent_id_cda2.
            string t_Alias = "cda" + p_Numero.ToString();

            // An unchecked centre adds neither column nor join, so no unused join reaches the
            // query.
            if (!_dt_Champs.FieldChecked(t_Alias))
                return;
            p_SQLHeader += t_Alias + ".ccl_cdpk_cda_libelle as " + t_Alias + ",";
            p_SQLFrom += " LEFT JOIN ccl_cdpk_cda " + t_Alias + " ON " + t_Alias + ".ccl_cdpk_cda_id = ccl_opport.parent_id_" + t_Alias + " ";
        }

        public void Fill_Liste_Parametrable_Opportunites(DataSet ds, eDemandeRequeteSQL p_Demande_Requete)
        {
            // Each header item is appended with a trailing comma or ", ", and the TrimEnd at the
            // end removes the last one.
            claDataAdapter oAdapter = null; claDataCommand oCommand = null; string SQLHeader = string.Empty; string SQLFrom = string.Empty; string SQLWhere = string.Empty;
            string SQLFromGroupe = string.Empty; string SQLGroupBy = string.Empty;

            // These typed tables are used only as catalogues of column names for
            // Ajouter_Champs_Selectionnes.
            dsOpport0.crmd_opport_infoDataTable dt_oppt = new dsOpport0.crmd_opport_infoDataTable();
            dsSociete0.crmd_societeDataTable dt_soc = new dsSociete0.crmd_societeDataTable();
            dsEtablissement0.crmd_etablissementDataTable dt_etab = new dsEtablissement0.crmd_etablissementDataTable();
            
            // Shared by both Ajouter_Champs_Selectionnes calls, so a column already taken from
            // ccl_opport is not selected again from societe_groupe.
            List<string> ListJoin = new List<string>();

            bool bOppt_Join_Societe = false;

            // Checked names in these arrays are selected by name as they stand, and any hit turns
            // on the crm_soc1 join below.
            string[] tBeltaro_cdas = new string[] { "For_BudgetMensuel_ID_CDA", "For_AdvDep_ID_CDA", "For_AdvSalaire_ID_CDA" };
            string[] tBeltaro_autres = new string[] { "For_Budget_ID_CDA", "For_BudgetExec_Previ_montant", "For_BudgetTreso_Exec_MontantPrevi", "For_BudgetTocCapex_Exec_MontantPrevi", "For_BudgetTocFct_Exec_MontantPrevi", "For_AdvDep_Etat_An_Previ", "For_AdvDep_Etat_An_Exec0", "For_AdvDep_Etat_Obj_Previ", "For_AdvDep_Etat_Obj_Exec0", "For_AdvDep_Etat_N_Previ", "For_AdvDep_Etat_N_Exec0", "For_AdvSalaire_Etat_N_Previ", "For_AdvSalaire_Etat_N_Exec", "For_UOEtat_N_Exec" };
            string[] sSqlCdas_CCL = new string[] { "ccl_cdpk_cda_codeetab", "ccl_cdpk_cda_id", "ccl_cdpk_cda_libelle", "crmd_opport_cringroupe_code", "crmd_opport_cringroupe_libelle", "crmd_opport_crincontact_nom", "crmd_opport_crincontact_prenom", "crmd_opport_crincontact_telephone", "crmd_opport_crincontact_portable", "crmd_statutopp_libelle", "crmd_opport_gestionnaire_nom", "crmd_opport_gestionnaire_prenom" };
            
            bool OppCreez_Average90yes = false;
            string[] tChampsMiseEnforme = new string[] { "ccl_matcode", "ccl_number", "ccl_boolean", "For_AdvSalaire_Etat_N_Previ", "ccl_liste_multiple", "ccl_money", "ccl_open_combo", "ccl_open_combo_from_list" };

            // Clears the inherited result fields before the build; they are cleared again just
            // before execution.
            f_Raz_Result();

            SQLFrom += " FROM ccl_opport ";

            DataTable dtOp = dt_oppt; Ajouter_Champs_Selectionnes(ref dtOp, ref ListJoin, ref SQLHeader, "ccl_opport");

            if (_dt_Champs.FieldChecked("crmd_opport_id"))
            {
                SQLHeader += "crmd_opport_id, crmd_opport_code,";
                SQLFrom += " LEFT JOIN crm_opportmetier ON ccl_opport.parent_id_enu = crm_opportmetier.crmd_opport_metiercoor_id ";
            }
            if (_dt_Champs.FieldChecked("crmd_soc_code"))
            {
                SQLHeader += "crmd_soc_code,";
                SQLFrom += " LEFT JOIN crm_societe ON ccl_societe.parent_id_soc = crm_societe.crmd_soc_soc " + " LEFT JOIN ccl_invoice_customer ON crm_societe.crmd_soc_code = ccl_invoice_customer.invc_cust_num ";
            }
            // The subquery sums ccl_societe_infos_m_efmoy over rows with
            // ccl_societe_infos_m_encours = 1 per company and joins the total as tt on
            // ccl_societe; the header wraps it in sum() again.
            if (_dt_Champs.FieldChecked("ccl_societe_mois_effectifmonth")) { SQLHeader += "sum(ccl_societe_mois_effectifmonth) as ccl_societe_mois_effectifmonth,"; SQLFrom += " LEFT JOIN (SELECT parent_id_soc AS endR_societe, SUM(ccl_societe_infos_m_efmoy) AS ccl_societe_mois_effectifmonth FROM ccl_societe_infos_m WHERE ccl_societe_infos_m_encours = 1 GROUP BY ccl_societe_infos_m.parent_id_soc) AS tt ON tt.endR_societe = ccl_societe.ccl_societe_id "; }
            if (_dt_Champs.FieldChecked("crmd_soc_commentaires"))
            {
                SQLHeader += "crmd_soc_commentaires,";
                SQLFrom += "";
            }
            if (_dt_Champs.FieldChecked("crmd_etab_codeetab"))
            {
                SQLHeader += "crmd_etab_societecodesoc,crmd_etab_codeetab,";
                SQLFrom += " INNER JOIN crm_etablissement ON crm_societe.crmd_soc_soc = crm_etablissement.crmd_etab_societecodesoc ";
            }
            if (_dt_Champs.FieldChecked("crmd_etab_cp"))
            {
                SQLHeader += "crmd_etab_cp,";
                SQLFrom += "";
            }
            if (_dt_Champs.FieldChecked("crmd_etab_ville"))
            {
                SQLHeader += "crmd_etab_ville,";
                SQLFrom += "";
            }
            if (_dt_Champs.FieldChecked("crmd_distrib_libelle"))
            {
                SQLHeader += "crmd_distrib_libelle,";
                SQLFrom += " LEFT JOIN crm_distribution ON crm_distribution.crmd_distrib_soc = ccl_invoice_customer.invc_cust_package ";
            }

            // Matches every company whose id appears between commas in ccl_societe_ht_ids; for
            // ",12,40," the companies with ids 12 and 40 both join, so one opportunity can produce
            // several rows.
            SQLFrom += " LEFT JOIN ccl_societe societe_groupe ON ccl_societe.ccl_societe_ht_ids LIKE '%,'+CAST(societe_groupe.ccl_societe_id AS VARCHAR(32))+',%' ";
            DataTable dtS = dt_soc; Ajouter_Champs_Selectionnes(ref dtS, ref ListJoin, ref SQLHeader, "societe_groupe");

            if (_dt_Champs.FieldChecked("crmd_etab_assujettitva"))
            {
                SQLHeader += "crmd_etab_assujettitva,";
                SQLFrom += "";
            }
            if (_dt_Champs.FieldChecked("crmd_etab_secteurpublic"))
            {
                SQLHeader += "crmd_etab_secteurpublic,";
                SQLFrom += "";
            }
            if (_dt_Champs.FieldChecked("For_TypeCollectivite_LibCourt"))
            {
                SQLHeader += "For_TypeCollectivite_LibCourt,";
                SQLFrom += " LEFT JOIN Fournisseur ON Fournisseur.For_TypeCollectivite_ID = crm_societe.For_TypeCollectivite_ID";
            }
            if (_dt_Champs.FieldChecked("crmd_soc_ape_code"))
            {
                SQLHeader += "crmd_soc_ape_code,";
                SQLFrom += "";
            }
            if (_dt_Champs.FieldChecked("crmd_soc_ape_libelle"))
            {
                SQLHeader += "crmd_soc_ape_libelle,";
                SQLFrom += "";
            }
            if (_dt_Champs.FieldChecked("crmd_etab_effectif"))
            {
                SQLHeader += "crmd_etab_effectif,";
                SQLFrom += "";
            }
            if (_dt_Champs.FieldChecked("crmd_etab_siren"))
            {
                SQLHeader += "crmd_etab_siren, crmd_soc_siren,";
                SQLFrom += "";
            }
            if (_dt_Champs.FieldChecked("crmd_etab_banquebic"))
            {
                SQLHeader += "crmd_etab_banquebic,";
                SQLFrom += "";
            }
            if (_dt_Champs.FieldChecked("crmd_etab_banqueiban"))
            {
                SQLHeader += "crmd_etab_banqueiban,";
                SQLFrom += "";
            }
            if (_dt_Champs.FieldChecked("crmd_etab_banquelibelle"))
            {
                SQLHeader += "crmd_etab_banquelibelle,";
                SQLFrom += "";
            }
            if (_dt_Champs.FieldChecked("crmd_etab_erpid"))
            {
                SQLHeader += "crmd_etab_erpid,";
                SQLFrom += "";
            }
            if (_dt_Champs.FieldChecked("crmd_etab_erplibelle"))
            {
                SQLHeader += "crmd_etab_erplibelle,";
                SQLFrom += "";
            }
            if (_dt_Champs.FieldChecked("crmd_opport_orielibelle"))
            {
                SQLHeader += "crmd_opport_orielibelle,";
                SQLFrom += " LEFT JOIN crm_opportorigine ON ccl_opport.parent_id_oppt = crm_opportorigine.crmd_opport_orient ";
            }
            if (_dt_Champs.FieldChecked("crmd_etab_adresse") || _dt_Champs.FieldChecked("crmd_etab_adresse2") || _dt_Champs.FieldChecked("crmd_etab_adresse3"))
            {
                if (_dt_Champs.FieldChecked("crmd_etab_adresse"))
                {
                    SQLHeader += "crmd_etab_adresse,";
                }
                if (_dt_Champs.FieldChecked("crmd_etab_adresse2"))
                {
                    SQLHeader += "crmd_etab_adresse2,";
                }
                if (_dt_Champs.FieldChecked("crmd_etab_adresse3"))
                {
                    SQLHeader += "crmd_etab_adresse3,";
                }
                SQLFrom += "";
            }
            if (_dt_Champs.FieldChecked("crmd_opport_datedecision")) { SQLHeader += "crmd_opport_datedecision, "; SQLFrom += ""; }
            if (_dt_Champs.FieldChecked("crmd_opport_daterelance")) { SQLHeader += "crmd_opport_daterelance, "; SQLFrom += ""; }
            if (_dt_Champs.FieldChecked("crmd_opport_commentairemetier")) { SQLHeader += "crmd_opport_commentairemetier,"; SQLFrom += ""; }
            if (_dt_Champs.FieldChecked("ccl_opport_creez_date")) { SQLHeader += "ccl_opport_creez_date,"; SQLFrom += ""; }

            List<string> lstAliasOppt = new List<string>();
            // ToList makes a separate list, so the helper works on a copy rather than on the
            // user's restriction aliases.
            List<string> lstAliasSociete = _oUserInfo.Restriction_Societe.Liste_TableAliasMeta.ToList();
            // Metadata-driven columns are appended in two passes, the first with an empty alias
            // list and the second with the user's company aliases.
            claDataMeta_VB.Construire_SQL_Liste_Parametrable(ref _dt_Champs, ref SQLHeader, ref SQLGroupBy, ref SQLFrom, 7, "", lstAliasOppt);
            claDataMeta_VB.Construire_SQL_Liste_Parametrable(ref _dt_Champs, ref SQLHeader, ref SQLGroupBy, ref SQLFrom, 1, "", lstAliasSociete);

            // [fin des colonnes simples]

            foreach (string sCol in tBeltaro_cdas)
                if (_dt_Champs.FieldChecked(sCol))
                {
                    SQLHeader = SQLHeader + "" + sCol + ",";
                    bOppt_Join_Societe = true;
                }

            foreach (string sCol in tBeltaro_autres)
                if (_dt_Champs.FieldChecked(sCol + ""))
                {
                    SQLHeader = SQLHeader + "" + sCol + " as " + sCol + "" + ",";
                    bOppt_Join_Societe = true;
                }

            if (_dt_Champs.FieldChecked("crmd_opport_gestionnaire_email"))
            {
                SQLHeader += " crm_crincontact1.crmd_crincontact_email, ";
                // These joins are kept apart in SQLFromGroupe so they land after the crm_soc1
                // join, which they must follow.
                SQLFromGroupe += " LEFT JOIN crm_crincontact crm_crincontact1 ON crm_opport.crmd_opport_gestionnaire = crm_crincontact1.crmd_crincontact_id ";
                bOppt_Join_Societe = true;
            }
            if (_dt_Champs.FieldChecked("crmd_opport_gestionnaire_chansletat"))
            {
                SQLHeader += "ccl_listassokdo.libelle As crmd_opport_gestionnaire_chansletat,";
                // This join refers to the alias crm_crincontact1, which is defined by the
                // gestionnaire_email join added before it.
                SQLFromGroupe += " LEFT JOIN configuration_list ccl_listassokdo ON crm_crincontact1.crmd_crincontact_chansjobenu = ccl_listassokdo.id_enu AND ccl_listassokdo.name='crm_crincontact_chansjobenu' ";
                bOppt_Join_Societe = true;
            }
            if (_dt_Champs.FieldChecked("crmd_opport_crincontact_email"))
            {
                SQLHeader += " crm_crincontact2.crmd_crincontact_email, ";
                SQLFromGroupe += " LEFT JOIN crm_crincontact crm_crincontact2 ON crm_opport.crmd_id_crincontact = crm_crincontact2.crmd_crincontact_id ";
                bOppt_Join_Societe = true;
            }
            if (_dt_Champs.FieldChecked("crmd_opport_gestionnaire_codegest"))
            {
                SQLHeader += " crm_opportunite_gestionnaire.crmd_opport_gest_opporttransfcod1, ";
                SQLFromGroupe += "";
                bOppt_Join_Societe = true;
            }
            if (_dt_Champs.FieldChecked("crmd_opport_client_codesage"))
            {
                SQLHeader += "crm_opportunite_client.crmd_opport_oppt_ext_cptclientsage1, ";
                SQLFromGroupe += "";
                bOppt_Join_Societe = true;
            }

            // One shared crm_soc1 join is added however many of the flagged fields are checked,
            // followed by the collected contact joins in the order they were added.
            if (bOppt_Join_Societe)
            {
                SQLFrom += " LEFT JOIN crm_societe crm_soc1 ON ccl_opport.crmd_opport_codesoc = crm_soc1.crmd_soc_code ";
                SQLFrom += SQLFromGroupe;
            }

            if (_dt_Champs.FieldChecked("ccl_opport_creez_average90")) { SQLHeader += "ccl_opport_creez_average90, "; OppCreez_Average90yes = true; }

            // Each checked formatting field is selected under its own name as alias.
            foreach (string sCol in tChampsMiseEnforme)
                if (_dt_Champs.FieldChecked(sCol + ""))
                {
                    SQLHeader = SQLHeader + "" + sCol + " as " + sCol + "" + ",";
                    OppCreez_Average90yes = true;
                }

            if (OppCreez_Average90yes)
            {
                SQLFrom += "";
            }

            // Centres 1 to 3 each add their own aliased join when checked.
            for (int iCda = 1; iCda <= 3; iCda++)
            {
                f_Construire_SQL_Cda(ref SQLHeader, ref SQLFrom, (short)iCda);
            }

            dsListeConfig.dtListeChampRow oChamp = null;
            foreach (string sCol in sSqlCdas_CCL)
                if (_dt_Champs.FieldChecked(sCol))
                {
                    // A checked field that FindByFieldName cannot return adds nothing; otherwise
                    // its SQLSelect expression, when not blank, is aliased to the field name in
                    // place of the bare column.
                    oChamp = _dt_Champs.FindByFieldName(sCol);
                    if (oChamp != null)
                    {
                        if (!string.IsNullOrWhiteSpace(oChamp.SQLSelect))
                        {
                            SQLHeader = SQLHeader + oChamp.SQLSelect + " as " + sCol + ",";
                        }
                        else
                        {
                            SQLHeader = SQLHeader + "" + sCol + ",";
                        }
                    }
                }

            if (_dt_Champs.FieldChecked("ccl_opport_creez_lots")) { SQLHeader += "ccl_opport_creez_lots, "; }
            if (_dt_Champs.FieldChecked("ccl_opport_creez_hds")) { SQLHeader += "ccl_opport_creez_hds, "; }

            // Nouveautes
            if (_dt_Champs.FieldChecked("crmd_opport_lanouv"))
            {
                // The product catalogue name is returned under the field name crmd_opport_lanouv
                // so the list column keeps its key.
                SQLHeader = SQLHeader + "ccl_cata_prod.ccl_cata_prod_nom as crmd_opport_lanouv,";
                SQLFrom = SQLFrom + " LEFT JOIN ccl_cata_prod ON (ccl_opport.parent_id_lanouv =ccl_cata_prod.parent_id_prod_0xid)";
            }

            // Always selected, so the header is never empty; it has no trailing comma, so the
            // helpers below append after it.
            SQLHeader += "ccl_opport.modifie_le as modifie_le_oppt";

            fa_Construire_SQL_Recent_Nouveau(ref SQLHeader, ref SQLGroupBy, "ccl_opport");
            fa_Construire_SQL_Colonne_Mes_Opportunites(ref SQLHeader, ref SQLGroupBy, "");
            fa_Construire_SQL_Colonne_Mes_Societes(ref SQLHeader, ref SQLGroupBy, "");

            // Limits rows to the fixed FIELDVIEW field and the current environment's view.
            SQLWhere = " WHERE FIELDVIEW.parent_id_fld = 61580" + " AND FIELDVIEW.parent_id_vw = " + _Id_env.ToString();
            // Unless _ListeParam_InclureAnnules is set, rows whose parent_id_oppt equals the fixed
            // value are left out.
            if (!_ListeParam_InclureAnnules)
            {
                SQLWhere += " AND parent_id_oppt <> 12765368";
            }

            // rajout du Where pour les Opps
            fa_Construire_SQL_Restriction_Mes_Opportunites(ref SQLWhere);
            // ListeParam_Id_Opport defaults to -1, which applies no filter; a positive id limits
            // the list to that opportunity.
            if (_Id_Opport_Filtre > 0)
            {
                SQLWhere = SQLWhere + " AND ccl_opport.parent_id_oppt = " + _Id_Opport_Filtre.ToString();
            }

            // Combines the caller's free filter with the clauses built above.
            CalreVo.Kernel.SqlTools.addAnd(ref SQLWhere, _ListeParam_Filtre);

            // Strips trailing spaces and commas, so "a, b, " becomes "a, b".
            SQLHeader = SQLHeader.TrimEnd(' ', ',');

            f_Raz_Result();
            // The count uses only FROM and WHERE and ignores the header, but it keeps every join,
            // so rows multiplied by joins are counted as well.
            if (p_Demande_Requete == eDemandeRequeteSQL.ecDemandeRequeteSQL_Count)
            {
                oCommand = _oDataObjectProvider.NewDataCommand();
                oCommand.CommandText = "SELECT COUNT(ccl_opport.parent_id_oppt) ";
                oCommand.CommandText += SQLFrom;
                oCommand.CommandText = oCommand.CommandText + "" + SQLWhere;
                // Kept so the exact text that ran, or failed, can be retrieved after the call.
                _LastRequest = oCommand.CommandText;
                if (!(oCommand.ExecuteScalar()))
                {
                    // Copies the failing query to the Windows clipboard before reporting the
                    // error.
                    System.Windows.Forms.Clipboard.SetDataObject(_LastRequest, true);
                    f_Throw_Error(oCommand.ErrorMsg, oCommand.CommandText, "", "");
                }
                _Result_Count = ((int)oCommand.Result);
            }
            else
            {
                oAdapter = _oDataObjectProvider.NewDataAdapter();
                // The opportunity key is always the first column, ahead of the configured ones.
                oAdapter.SelectText = "SELECT ccl_opport.parent_id_oppt, " + SQLHeader + "";
                oAdapter.SelectText += SQLFrom;
                oAdapter.SelectText = oAdapter.SelectText + "" + SQLWhere;
                oAdapter.AddTableMappings("ccl_opport");
                _LastRequest = oAdapter.SelectText;
                // Only a Select request fills ds; for any other kind the text is built and stored
                // in _LastRequest without running.
                if ((p_Demande_Requete == eDemandeRequeteSQL.ecDemandeRequeteSQL_Select) && (!(oAdapter.Fill(ds))))
                {
                    System.Windows.Forms.Clipboard.SetDataObject(_LastRequest, true);
                    f_Throw_Error(oAdapter.ErrorMsg, oAdapter.SelectText, "Impossible de recuperer les Opportunités.", "");
                }
            }
        }
    }
}
