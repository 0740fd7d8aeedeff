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
        private static class Edata
        {
            public const string U_ID_USER = "@id_user";
            public const string U_ID_CONTACT = "@id_contact";
        }

        // -- groupes d'utilisateurs et leurs membres
        private const string PIC00555 = "crmp_groupe_user";
        private const string PIC00208 = "SELECT g.id_groupe_user, g.lib_groupe_user";
        private const string PIC00086 = " FROM crmp_groupe_user g";
        private const string PIC00014 = " WHERE ";
        private const string PIC00272 = "g.id_env = ";
        private const string PIC00278 = " AND g.annule = 0";
        private const string PIC00414 = " ORDER BY g.lib_groupe_user";
        private const string PIC00036 = "crmp_groupe_user_det";
        private const string PIC00035 = "SELECT id_groupe_user_det, id_groupe_user, id_user FROM crmp_groupe_user_det";

        // -- personnes (dtPersonne) : id_enreg, id_table, nom_prenom, email, email2, filtre_mes_societes, id_societe,
        //    lib_societe, id_groupe_societe, Id_Mailbox, num_ordre, selected
        private const string PIC00007 = "dtPersonne";
        private const string PIC00040 = PIC00007;
        private static readonly string PIC00037 = "SELECT grp.id_groupe AS id_enreg, " + (int)eSchemaTable.crmd_groupe +
            " AS id_table, grp.lib_groupe AS nom_prenom, NULL AS email, NULL AS email2, NULL AS filtre_mes_societes,";
        private const string PIC00038 = " 0 AS id_societe, '' AS lib_societe, grp.id_groupe AS id_groupe_societe, 0 AS Id_Mailbox," +
            " 3 AS num_ordre, CAST(0 AS bit) AS selected FROM crmd_groupe grp LEFT JOIN crmd_societe Soc ON Soc.id_groupe = grp.id_groupe";
        private const string PIC00500 = " WHERE ";
        private const string PIC00303 = "grp.annule = 0 AND grp.id_env = ";
        private const string PIC00039 = " GROUP BY grp.id_groupe, grp.lib_groupe";

        private static readonly string PIC00248 = "SELECT u.id_user AS id_enreg, " + (int)eSchemaTable.crmp_user +
            " AS id_table, u.nom + ' ' + u.prenom AS nom_prenom,";
        private const string PIC00190 = " u.email, NULL AS email2, NULL AS filtre_mes_societes,";
        private const string PIC00222 = " 0 AS id_societe, '' AS lib_societe, 0 AS id_groupe_societe,";
        private const string PIC00238 = " 0 AS Id_Mailbox, 1 AS num_ordre, CAST(0 AS bit) AS selected";
        private const string PIC00489 = " FROM crmp_user u";
        private const string PIC00155 = " INNER JOIN crmp_profil_regis pr";
        private const string PIC00144 = " ON pr.id_profil = u.id_profil";
        private const string PIC00095 = "u.actif = 1";
        private const string PIC00611 = " AND pr.cle = '";
        private const string PIC00079 = "'";
        private const string PIC00582 = " AND u.id_env = ";
        private const string PIC00547 = "";
        private const string PIC00527 = " AND u.id_user = @id_user";
        private const string PIC00476 = "id_user";
        private const string PIC00197 = " UNION ALL ";

        private static readonly string PIC00265 = "SELECT c.id_contact AS id_enreg, " + (int)eSchemaTable.crmd_contact +
            " AS id_table, c.nom + ' ' + c.prenom AS nom_prenom,";
        private const string PIC00261 = " c.email_pro AS email, c.email_perso AS email2, ";
        private const string PIC00348 = "filtre_mes_societes";
        private const string PIC00090 = " c.id_societe, Soc.lib_societe, Soc.id_groupe AS id_groupe_societe,";
        private const string PIC00126 = " 0 AS Id_Mailbox, 2 AS num_ordre, CAST(0 AS bit) AS selected";
        private const string PIC00157 = " FROM crmd_contact c";
        private const string PIC00189 = " LEFT JOIN crmd_societe Soc ON Soc.id_societe = c.id_societe";
        private const string PIC00305 = " WHERE c.annule = 0 AND c.id_env = ";
        private const string PIC00521 = "";
        private const string PIC00386 = " WHERE c.id_contact = @id_contact";
        private const string PIC00317 = "id_contact";

        // -- tables de codes
        private const string DIC00001 = "crmp_naf";
        private const string QIC0021 = "SELECT * FROM crmp_naf WHERE cod_naf_division = ";
        private const string QIC0023 = "SELECT lib_naf FROM crmp_naf WHERE cod_naf = ";
        private const string DIC00002 = "crmp_naf_division";
        private const string QIC0027 = "SELECT cod_naf_division, ";
        private const string QIC0028 = "cod_naf_division + ' - ' + lib_naf_division AS lib_naf_division FROM crmp_naf_division ORDER BY cod_naf_division";
        private const string DIC00003 = "crmp_forme_juridi";
        private const string QIC0053 = "SELECT id_forme_juridique, ";
        private const string QIC0054 = "lib_forme_juridi FROM crmp_forme_juridi ORDER BY lib_forme_juridi";
        private const string DIC00006 = "crmp_scenario_vent";
        private const string QIC0057 = "SELECT id_scenario_vente, ";
        private const string QIC0058 = "lib_scenario_vente FROM crmp_scenario_vent ORDER BY lib_scenario_vente";

        /// <summary>
        /// Sociétés de l'environnement visibles par l'utilisateur (puis la société 0, non renseignée), groupes et pays
        /// </summary>
        private void InitialiserAdaptateursSocietes()
        {
            string sWhere = "Soc.annule = 0 AND Soc.id_env = @id_env AND Soc.id_societe <> 0";
            fa_Construire_SQL_Restriction_Mes_Societes(ref sWhere);

            _daSocietes1 = f_Adapter_Societes(Constantes.kTableSociete, "SELECT Soc.id_societe, Soc.lib_societe, Soc.id_groupe, Soc.code_postal," +
                " Soc.ville, Soc.cod_pays, Soc.code_departem_fr FROM crmd_societe Soc WHERE " + sWhere + " ORDER BY Soc.lib_societe", true);
            _daSocietes2 = f_Adapter_Societes("dtGroupe", "SELECT id_groupe, lib_groupe FROM crmd_groupe WHERE annule = 0 AND id_env = @id_env ORDER BY lib_groupe", true);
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
