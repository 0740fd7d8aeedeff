/*
 * Builds the SELECT and JOIN parts of SQL queries over company rows, which every join here expects
 * under the alias T4, according to which entries of a field-list table are checked. The string
 * overload builds a fresh claRequeteSQL through the request overload and appends only its Select
 * text to the caller's string. The request overload first adds the simple fields, then adds one
 * selected column and one LEFT JOIN for each checked lookup field. It then passes the gathered
 * select, group-by and join text through claDataMeta_VB.Construire_SQL_Liste_Parametrable and
 * writes the results back. A separate method adds address-complement columns and joins under an
 * alias chosen by the caller.
 */
using System;
using System.Data;
using System.Collections.Generic;
using System.Data.SqlClient;
using ReflexClient.Common;

namespace ReflexClient.DataLayer
{
    public class claDataSocieteHelper
    {

        /// <summary>
        /// fonction générique de construction de requete concernant les sociétés à partir d'000_l_champ. 
        /// </summary>
        /// <param name="p_dt_Champs"></param>
        /// <param name="p_sql_select"></param>
        /// <param name="p_alias_table_principale"></param>
        public static void Construire_Requete_Champs_Societe(dsListeConfig.dtListeChampDataTable p_dt_Champs, ref string p_sql_select, string p_alias_table_principale)
        {
            // A new request object is used so the caller's select string is extended with text
            // built from this field table alone.
            claRequeteSQL l_select = new claRequeteSQL();

            // Only the Select text of the built request is copied back; its GroupBy and Join are
            // not returned through this overload.
            Construire_Requete_Champs_Societe(p_dt_Champs, ref l_select, p_alias_table_principale);
            p_sql_select += l_select.Select;
        }


        /// <summary>
        /// fonction générique de construction de requete concernant les sociétés à partir d'000_l_champ. 
        /// pour une utilisation passant par le côté Vb
        /// </summary>
        /// <param name="p_requete">la string passée par ref, contient la requete finalisée à l'utilisation de la fonction</param>
        public static void Construire_Requete_Champs_Societe(dsListeConfig.dtListeChampDataTable p_dt_Champs, ref claRequeteSQL p_requete, string p_alias_table_principale)
        {

            List<string> l_listeSimples;
            string select, groupby, join;
            List<string> l_listeChampTablesNonListeConfig;
            // An empty table typed as the company table is handed to the simple-field step
            // together with the field list.
            DataTable l_dtChampsNonListeConfig = new dsSociete0.crmd_societeDataTable();

            l_listeSimples = new List<string> ();
        
        // Simple fields go in first, with "T4" given as the company table alias, before the
        // hard-coded lookups that follow.
        p_requete.ListeParam_Ajouter_Champs_Simples(p_dt_Champs, l_dtChampsNonListeConfig, l_listeSimples, "T4");
        
        
        //Les champs codés en dur, à cause des typeCalcul == tcSOCIETE
        if (p_dt_Champs.FieldChecked("000_l_champ_0015"))
        {
            // Each checked lookup adds one labelled column and one LEFT JOIN, so companies with no
            // matching lookup row are still returned, with NULL in that column. Every join needs
            // its own alias because some tables are joined more than once: crmm_pays is T5 for the
            // head-office country through crmd_societe_0008 and T17 for the exchange country
            // through crmd_societe_0013.
            p_requete.AddSelect("T5.libelle AS libelle_pays_siege_social_0015");
            p_requete.AddJoin("LEFT JOIN crmm_pays T5 WITH (NOLOCK) ON (T4.crmd_societe_0008 = T5.crmm_pays_0001)");
         }
        if (p_dt_Champs.FieldChecked("000_l_champ_0010"))
        {
            p_requete.AddSelect("T7.lib_famille AS lib_famille_0010");
            p_requete.AddJoin("LEFT JOIN crmf_famille_client T7 WITH (NOLOCK) ON (T4.crmd_societe_0014 = T7.crmf_famille_client_0001)");
         }
        if (p_dt_Champs.FieldChecked("000_l_champ_0032"))
        {
            p_requete.AddSelect("T10.crmm_ssfamille_clt_0002 AS cod_ssfamille_0032");
            p_requete.AddJoin("LEFT JOIN crmm_ssfamille_client T10 WITH (NOLOCK) ON (T4.crmd_societe_0015 = T10.crmm_ssfamille_clt_0001)");
         }
        if (p_dt_Champs.FieldChecked("000_l_champ_0016"))
        {
            p_requete.AddSelect("T12.lib_code_naf AS lib_code_naf_0016");
            p_requete.AddJoin("LEFT JOIN crmm_naf T12 WITH (NOLOCK) ON (T4.crmd_societe_0012 = T12.cod_code_naf)");
         }
        if (p_dt_Champs.FieldChecked("000_l_champ_0025"))
        {
            p_requete.AddSelect("T14.lib_cod_naf_interne AS lib_cod_naf_interne_0025");
            p_requete.AddJoin("LEFT JOIN crmm_naf_interne T14 WITH (NOLOCK) ON (T4.crmd_societe_0023 = T14.cod_naf_interne)");
         }
        if (p_dt_Champs.FieldChecked("000_l_champ_0009"))
        {
            p_requete.AddSelect("T15.lib_typsoc AS lib_typsoc_0009");
            p_requete.AddJoin("LEFT JOIN crmm_typsoc T15 WITH (NOLOCK) ON (T4.crmd_societe_0007 = T15.cod_typsoc)");
         }
        if (p_dt_Champs.FieldChecked("000_l_champ_0014"))
        {
            p_requete.AddSelect("T17.libelle AS libelle_pays_echanges_0014");
            p_requete.AddJoin("LEFT JOIN crmm_pays T17 WITH (NOLOCK) ON (T4.crmd_societe_0013 = T17.crmm_pays_0001)");
         }
        if (p_dt_Champs.FieldChecked("000_l_champ_0017"))
        {
            p_requete.AddSelect("T18.lib_code_ape AS lib_code_ape_0017");
            p_requete.AddJoin("LEFT JOIN crmm_ape T18 WITH (NOLOCK) ON (T4.crmd_societe_0010 = T18.cod_code_ape)");
         }
        if (p_dt_Champs.FieldChecked("lib_code_ape2_0019"))
        {
            // These three fields are tested by their column alias names instead of "000_l_champ_"
            // keys, and their columns are added through AddSelectAlias with true as the third
            // argument.
            p_requete.AddSelectAlias("T19.lib_code_ape", "lib_code_ape2_0019", true);
            p_requete.AddJoin("LEFT JOIN crmm_ape T19 WITH (NOLOCK) ON (T4.crmd_societe_0011 = T19.cod_code_ape)");
         }
        if (p_dt_Champs.FieldChecked("cod_sssecteur_0022"))
        {
            p_requete.AddSelectAlias("T20.crmm_soussoussec_0002", "cod_sssecteur_0022", true);
            p_requete.AddJoin("LEFT JOIN crmm_soussoussec T20 WITH (NOLOCK) ON (T4.crmd_societe_0017 = T20.crmm_soussoussec_0001)");
         }
        if (p_dt_Champs.FieldChecked("cod_secteur_0021"))
        {
            p_requete.AddSelectAlias("T21.crmm_soussec_0002", "cod_secteur_0021", true);
            p_requete.AddJoin("LEFT JOIN crmm_soussec T21 WITH (NOLOCK) ON (T4.crmd_societe_0016 = T21.crmm_soussec_0001)");
         }
        if (p_dt_Champs.FieldChecked("000_l_champ_0031"))
        {
            p_requete.AddSelect("T22.picture AS logo_0031");
            p_requete.AddJoin("LEFT JOIN crmm_picture T22 WITH (NOLOCK) ON (T4.crmd_societe_0036= T22.cod_picture)");
         }
        if (p_dt_Champs.FieldChecked("000_l_champ_0006"))
        {
            p_requete.AddSelect("T23.lib_tabl_CA AS lib_tabl_CA_0006");
            p_requete.AddJoin("LEFT JOIN crmm_tabl_CA T23 WITH (NOLOCK) ON (T4.crmd_societe_0019 = T23.cod_tabl_CA)");
         }
        if (p_dt_Champs.FieldChecked("000_l_champ_0028"))
        {
            // dmm_annee_fiscale is also joined twice: T24 through crmd_societe_0021 here and T25
            // through crmd_societe_0018 below.
            p_requete.AddSelect("T24.lib_annee_fiscale AS lib_annee_fiscale_CA_0028");
            p_requete.AddJoin("LEFT JOIN dmm_annee_fiscale T24 WITH (NOLOCK) ON (T4.crmd_societe_0021 = T24.cod_annee_fiscale)");
         }
        if (p_dt_Champs.FieldChecked("000_l_champ_0007"))
        {
            p_requete.AddSelect("T25.lib_annee_fiscale AS lib_annee_fiscale_0007");
            p_requete.AddJoin("LEFT JOIN dmm_annee_fiscale T25 WITH (NOLOCK) ON (T4.crmd_societe_0018 = T25.cod_annee_fiscale)");
         }
        if (p_dt_Champs.FieldChecked("000_l_champ_0012"))
        {
            p_requete.AddSelect("T26.lib_code_monnaie AS code_ISO_devise_0012");
            p_requete.AddJoin("LEFT JOIN crmm_monnaie T26 WITH (NOLOCK) ON (T4.crmd_societe_0020 = T26.cod_code_monnaie)");
         }
        // The phone prefix function is joined once as T27 if any of the three fields is checked,
        // and each column is selected only when its own field is checked. For example, if only
        // 0004 is checked, the query gets SOCIETE_pays_tel_FAX_0004 and the single join.
        if ((p_dt_Champs.FieldChecked("000_l_champ_0003")) || (p_dt_Champs.FieldChecked("000_l_champ_0004"))
            || (p_dt_Champs.FieldChecked("000_l_champ_0002")))
        {
            if (p_dt_Champs.FieldChecked("000_l_champ_0003"))
                p_requete.AddSelect("t27.SOCIETE_pays_tel_0003");
            if (p_dt_Champs.FieldChecked("000_l_champ_0004"))
                p_requete.AddSelect("t27.SOCIETE_pays_tel_FAX_0004");
            if (p_dt_Champs.FieldChecked("000_l_champ_0002"))
                p_requete.AddSelect("t27.group_Pays_Indicatif_tel_0002");
            // This join matches on the company pkid, not on a lookup code column, and the function
            // result is wrapped in a derived table.
            p_requete.AddJoin("LEFT JOIN (SELECT * FROM dbo.get_INDICATIF_PAYS_SOCIETE()) T27 ON (T4.pkid = T27.CRMD_SOCIETE_0000)");
        }
        if (p_dt_Champs.FieldChecked("000_l_champ_0024"))
        {
            p_requete.AddSelect("T28.lib_docgen  AS lib_docgen_0024");
            p_requete.AddJoin("LEFT JOIN adnm_docgen T28 WITH (NOLOCK) ON (T4.crmd_societe_0050 = T28.crmm_docgen_0001)");
         }
        if (p_dt_Champs.FieldChecked("000_l_champ_0030"))
        {
            p_requete.AddSelect("T29.lib_docgen  AS docgen_colis_0030");
            p_requete.AddJoin("LEFT JOIN adnm_docgen T29 WITH (NOLOCK) ON (T4.crmd_societe_0041 = T29.crmm_docgen_0001)");
         }
        if (p_dt_Champs.FieldChecked("000_l_champ_0036"))
        {
            p_requete.AddSelect("clt_special_matblanc_0036");
            // The filter on code 1010 sits inside the derived table, so companies without that
            // code are still returned by the LEFT JOIN, with NULL in the selected column.
            p_requete.AddJoin("LEFT JOIN (SELECT * FROM dbo.get_stockage_special_societe() WHERE cod_stockage_special = 1010) T30 ON (T4.pkid = T30.crmd_societe_0000)");
         }
        if (p_dt_Champs.FieldChecked("000_l_champ_0062"))
        {
            p_requete.AddSelect("T31.RSLT_1 AS cltm_par_commentaire_pied_page_bon");
            // The table function is called with a fixed argument, and its rows are matched to
            // companies on pkid.
            p_requete.AddJoin("LEFT JOIN get_commentaire_cltm_param_pour_code_signalétique(2026) T31 ON (T4.pkid = T31.CRMD_SOCIETE_0000)");
         }

            // The request's text is copied into locals because the routine takes ref strings, and
            // C# cannot pass properties by ref.
            select = p_requete.Select;
            groupby = p_requete.GroupBy;
            join = p_requete.Join;
            // A dot is appended so the routine gets a ready column prefix; for example, "T4"
            // becomes "T4.".
            string alias_Table_2 = p_alias_table_principale + ".";

            // The routine runs after all hard-coded joins, so the select and join text it receives
            // already holds them. It also gets level 1, the prefix and this new empty list.
            l_listeChampTablesNonListeConfig = new List<string>();
            /// <summary>
            /// On construit le select en cours
            /// </summary>
            claDataMeta_VB.Construire_SQL_Liste_Parametrable(ref p_dt_Champs, ref select, ref groupby, ref join, 1, alias_Table_2, l_listeChampTablesNonListeConfig);

            // The possibly rewritten strings are stored back so the caller's request object
            // reflects what the routine produced.
            p_requete.Select = select;
            p_requete.GroupBy = groupby;
            p_requete.Join = join;
        }

        /// <summary>
        /// Cette fonction ajoute à la requete les champs et jointures de complément d'adresse
        /// </summary>
        /// <param name="p_requete"></param>
        /// <param name="p_dt_Champs"></param>
	    public static void Construire_Requete_Champs_Complement_Adresse(dsListeConfig.dtListeChampDataTable p_dt_Champs, ref claRequeteSQL p_requete, String p_alias_table)
        {
            // The complement, postal code and commercial joins all read columns through
            // p_alias_table, which is joined to crmd_societe_adresses only when 0031 is checked.
            // They therefore need 0031 checked, or that alias joined elsewhere in the query.
            bool bl_adresse = p_dt_Champs.FieldChecked("000_l_champ_0031");
            bool bl_compl_adresse = p_dt_Champs.FieldChecked("000_l_champ_0032");
            bool bl_code_postal = p_dt_Champs.FieldChecked("000_l_champ_0033");

            if (bl_adresse == true)
            {
                p_requete.AddSelect("PKID_CRMD_ADRESSE_0000");
                // For example, p_alias_table "A" gives "LEFT JOIN crmd_societe_adresses A WITH
                // (NOLOCK) ON (T4.PKID = A.crmd_societe_0000)".
                p_requete.AddJoin("LEFT JOIN crmd_societe_adresses " + p_alias_table + " WITH (NOLOCK) ON (" + "T4.PKID = " + p_alias_table + ".crmd_societe_0000)");
            }

            if (bl_compl_adresse == true)
            {
                p_requete.AddSelect("COMPL_ADRESSE_0032");
                // The _COMPL suffix gives this join its own alias, such as A_COMPL, so it does not
                // clash with the address alias it links to through PKID_CRMD_ADRESSE_0000.
                p_requete.AddJoin("LEFT JOIN crmd_adresse " + p_alias_table + "_COMPL WITH (NOLOCK) ON (" + p_alias_table + "_COMPL.crmd_adresse_0000 = " + p_alias_table + ".PKID_CRMD_ADRESSE_0000)");
            }

            if (bl_code_postal == true)
            {
                p_requete.AddSelect("CP_ADRESSE_0033");
                // The postal code table, aliased with the _CODPOST suffix, is matched on
                // CRMD_SOCIETE_0019 of the address alias.
                p_requete.AddJoin("LEFT JOIN cpmm_cp " + p_alias_table + "_CODPOST WITH (NOLOCK) ON " + "(" + p_alias_table + "_CODPOST.cpmm_cp_0001=" + p_alias_table + ".CRMD_SOCIETE_0019)");
            }

            if (p_dt_Champs.FieldChecked("000_l_champ_0034"))
            {
                p_requete.AddSelect("COMMERCIAL_ADRESSE_0034");
                // The commercial table, aliased with the _COMM suffix, is matched on the address
                // alias's commercial_pkid. This field is read directly from the field table, not
                // through a flag captured earlier.
                p_requete.AddJoin("LEFT JOIN crmd_commercial " + p_alias_table + "_COMM WITH (NOLOCK) ON (" + p_alias_table + "_COMM.commercial_pkid = " + p_alias_table + ".commercial_pkid)");
            }
          
        }


    }
}
