/*
 * Holds the SQL fragments that the cache joins into its queries, and builds its four
 * company-related fill adapters. The dtPersonne fragments for groups, users and contacts are
 * written to return the same twelve columns in the same order, with num_ordre 1 for users, 2 for
 * contacts and 3 for groups. Fragments ending in "=" or "= " expect a value to be appended, while
 * @id_user, @id_contact and @id_env are bound as parameters. InitialiserAdaptateursSocietes
 * creates every company adapter through f_Adapter_Societes, which binds @id_env only when asked.
 */
using ReflexClient.Common;
using CalreVo.Data;

namespace ReflexClient.DataLayer
{
    /// <summary>
    /// Requêtes du cache : personnes (dsPersonne : groupes d'utilisateurs, leurs membres, puis dans dtPersonne les groupes
    /// de sociétés, les utilisateurs ayant le privilège de consulter les personnes et les contacts), sociétés (dsSociete)
    /// et tables de codes (NAF, formes juridiques, scénarios de vente).
    /// </summary>
    public partial class claDataCache
    {
        /// <summary>
        /// Parameter names including the @ as they appear in SQL text; PARAM_ID_USER and
        /// PARAM_ID_CONTACT hold the same names without it.
        /// </summary>
        private static class Edata
        {
            public const string U_ID_USER = "@id_user";
            public const string U_ID_CONTACT = "@id_contact";
        }

        // -- groupes d'utilisateurs et leurs membres
        private const string TABLE_GROUPE_USER = "crmp_groupe_user";
        private const string SELECT_GROUPE_USER = "SELECT g.id_groupe_user, g.lib_groupe_user";
        private const string FROM_GROUPE_USER = " FROM crmp_groupe_user g";
        private const string WHERE = " WHERE ";
        /// <summary>
        /// Ends in "= ", so the environment id is appended as a literal after it.
        /// </summary>
        private const string GROUPE_USER_ID_ENV = "g.id_env = ";
        private const string AND_GROUPE_USER_NON_ANNULE = " AND g.annule = 0";
        private const string ORDER_BY_LIB_GROUPE_USER = " ORDER BY g.lib_groupe_user";
        private const string TABLE_GROUPE_USER_DET = "crmp_groupe_user_det";
        private const string SELECT_GROUPE_USER_DET = "SELECT id_groupe_user_det, id_groupe_user, id_user FROM crmp_groupe_user_det";

        // -- personnes (dtPersonne) : id_enreg, id_table, nom_prenom, email, email2, filtre_mes_societes, id_societe,
        //    lib_societe, id_groupe_societe, Id_Mailbox, num_ordre, selected
        private const string TABLE_PERSONNE = "dtPersonne";
        /// <summary>
        /// Declared static readonly rather than const because concatenating a cast enum value is
        /// not a constant expression; the table number ends up as a literal id_table column.
        /// </summary>
        private static readonly string SELECT_PERSONNE_GROUPE = "SELECT grp.id_groupe AS id_enreg, " + (int)eSchemaTable.crmd_groupe +
            " AS id_table, grp.lib_groupe AS nom_prenom, NULL AS email, NULL AS email2, NULL AS filtre_mes_societes,";
        /// <summary>
        /// Groups carry no company: id_societe 0, an empty lib_societe, their own id as
        /// id_groupe_societe, and num_ordre 3. With GROUP_BY_GROUPE, the LEFT JOIN on crmd_societe
        /// still yields one row per group.
        /// </summary>
        private const string SELECT_PERSONNE_GROUPE_FROM_GROUPE = " 0 AS id_societe, '' AS lib_societe, grp.id_groupe AS id_groupe_societe, 0 AS Id_Mailbox," +
            " 3 AS num_ordre, CAST(0 AS bit) AS selected FROM crmd_groupe grp LEFT JOIN crmd_societe Soc ON Soc.id_groupe = grp.id_groupe";
        private const string GROUPE_NON_ANNULE_ID_ENV = "grp.annule = 0 AND grp.id_env = ";
        private const string GROUP_BY_GROUPE = " GROUP BY grp.id_groupe, grp.lib_groupe";

        private static readonly string SELECT_PERSONNE_USER = "SELECT u.id_user AS id_enreg, " + (int)eSchemaTable.crmp_user +
            " AS id_table, u.nom + ' ' + u.prenom AS nom_prenom,";
        private const string COLONNES_EMAIL_USER = " u.email, NULL AS email2, NULL AS filtre_mes_societes,";
        private const string COLONNES_SOCIETE_USER = " 0 AS id_societe, '' AS lib_societe, 0 AS id_groupe_societe,";
        private const string COLONNES_ORDRE_USER = " 0 AS Id_Mailbox, 1 AS num_ordre, CAST(0 AS bit) AS selected";
        private const string FROM_USER = " FROM crmp_user u";
        private const string INNER_JOIN_PROFIL_REGIS = " INNER JOIN crmp_profil_regis pr";
        private const string ON_PROFIL_USER = " ON pr.id_profil = u.id_profil";
        private const string USER_ACTIF = "u.actif = 1";
        /// <summary>
        /// Opens a quote that QUOTE closes, so the profile key goes between them: " AND pr.cle =
        /// '&lt;key&gt;'".
        /// </summary>
        private const string AND_CLE_PROFIL = " AND pr.cle = '";
        private const string QUOTE = "'";
        private const string AND_USER_ID_ENV = " AND u.id_env = ";
        private const string AND_USER_ID_USER = " AND u.id_user = @id_user";
        private const string PARAM_ID_USER = "id_user";
        private const string UNION_ALL = " UNION ALL ";

        private static readonly string SELECT_PERSONNE_CONTACT = "SELECT c.id_contact AS id_enreg, " + (int)eSchemaTable.crmd_contact +
            " AS id_table, c.nom + ' ' + c.prenom AS nom_prenom,";
        /// <summary>
        /// Ends with ", ", so the filtre_mes_societes column has to follow it to keep the column
        /// order.
        /// </summary>
        private const string COLONNES_EMAIL_CONTACT = " c.email_pro AS email, c.email_perso AS email2, ";
        private const string COLONNE_FILTRE_MES_SOCIETES = "filtre_mes_societes";
        /// <summary>
        /// These columns come through LEFT_JOIN_SOCIETE_CONTACT, so a contact whose id_societe
        /// matches no company gets NULL lib_societe and id_groupe_societe.
        /// </summary>
        private const string COLONNES_SOCIETE_CONTACT = " c.id_societe, Soc.lib_societe, Soc.id_groupe AS id_groupe_societe,";
        private const string COLONNES_ORDRE_CONTACT = " 0 AS Id_Mailbox, 2 AS num_ordre, CAST(0 AS bit) AS selected";
        private const string FROM_CONTACT = " FROM crmd_contact c";
        private const string LEFT_JOIN_SOCIETE_CONTACT = " LEFT JOIN crmd_societe Soc ON Soc.id_societe = c.id_societe";
        private const string WHERE_CONTACT_ID_ENV = " WHERE c.annule = 0 AND c.id_env = ";
        private const string WHERE_ID_CONTACT = " WHERE c.id_contact = @id_contact";
        private const string PARAM_ID_CONTACT = "id_contact";

        // -- tables de codes
        private const string TABLE_NAF = "crmp_naf";
        /// <summary>
        /// The quoted code is appended after "= ", as in Fill_Liste_Naf_ByDivision and
        /// Get_Libelle_Naf.
        /// </summary>
        private const string SELECT_NAF_PAR_DIVISION = "SELECT * FROM crmp_naf WHERE cod_naf_division = ";
        private const string SELECT_LIB_NAF = "SELECT lib_naf FROM crmp_naf WHERE cod_naf = ";
        private const string TABLE_NAF_DIVISION = "crmp_naf_division";
        private const string SELECT_COD_NAF_DIVISION = "SELECT cod_naf_division, ";
        private const string LIB_NAF_DIVISION_FROM_NAF_DIVISION = "cod_naf_division + ' - ' + lib_naf_division AS lib_naf_division FROM crmp_naf_division ORDER BY cod_naf_division";
        private const string TABLE_FORME_JURIDI = "crmp_forme_juridi";
        private const string SELECT_ID_FORME_JURIDIQUE = "SELECT id_forme_juridique, ";
        private const string LIB_FORME_JURIDI_FROM_FORME_JURIDI = "lib_forme_juridi FROM crmp_forme_juridi ORDER BY lib_forme_juridi";
        private const string TABLE_SCENARIO_VENT = "crmp_scenario_vent";
        private const string SELECT_ID_SCENARIO_VENTE = "SELECT id_scenario_vente, ";
        private const string LIB_SCENARIO_VENTE_FROM_SCENARIO_VENT = "lib_scenario_vente FROM crmp_scenario_vent ORDER BY lib_scenario_vente";

        /// <summary>
        /// Sociétés de l'environnement visibles par l'utilisateur (puis la société 0, non renseignée), groupes et pays
        /// </summary>
        private void InitialiserAdaptateursSocietes()
        {
            // Company 0 is left out here and loaded by the fourth adapter.
            // fa_Construire_SQL_Restriction_Mes_Societes receives sWhere by ref and can extend it
            // before it is placed into the SELECT.
            string sWhere = "Soc.annule = 0 AND Soc.id_env = @id_env AND Soc.id_societe <> 0";
            fa_Construire_SQL_Restriction_Mes_Societes(ref sWhere);

            // The first and fourth adapters both map to Constantes.kTableSociete and select the
            // same columns; the fourth one reads only company 0.
            _daSocietes1 = f_Adapter_Societes(Constantes.kTableSociete, "SELECT Soc.id_societe, Soc.lib_societe, Soc.id_groupe, Soc.code_postal," +
                " Soc.ville, Soc.cod_pays, Soc.code_departem_fr FROM crmd_societe Soc WHERE " + sWhere + " ORDER BY Soc.lib_societe", true);
            _daSocietes2 = f_Adapter_Societes("dtGroupe", "SELECT id_groupe, lib_groupe FROM crmd_groupe WHERE annule = 0 AND id_env = @id_env ORDER BY lib_groupe", true);
            // Countries are not per environment, so p_Env is false and no @id_env is bound.
            _daSocietes3 = f_Adapter_Societes("dtPays", "SELECT cod_pays, lib_pays FROM crmp_pays ORDER BY lib_pays", false);
            _daSocietes4 = f_Adapter_Societes(Constantes.kTableSociete, "SELECT Soc.id_societe, Soc.lib_societe, Soc.id_groupe, Soc.code_postal," +
                " Soc.ville, Soc.cod_pays, Soc.code_departem_fr FROM crmd_societe Soc WHERE Soc.id_societe = 0", false);
        }

        private claDataAdapter f_Adapter_Societes(string p_Table, string p_Select, bool p_Env)
        {
            claDataAdapter oAdapter = _oDataObjectProvider.NewFillAdapter();
            oAdapter.SelectText = p_Select;
            oAdapter.AddTableMappings(p_Table);
            if (p_Env)
            {
                oAdapter.AddSelectParameter("id_env", eDataType.Tinyint, false);
                oAdapter.set_SelectParameters("@id_env", _Id_env);
            }
            return oAdapter;
        }
    }
}
