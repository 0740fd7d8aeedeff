/*
 * Reads and writes companies in crmd_societe. A single-row adapter built in the constructor loads
 * and saves one company, while lists, counts and lookups run SQL through base helpers with named,
 * typed parameters. List queries share c_Select_Liste, and the competitor and partner filters are
 * templates whose {0} takes either one company parameter or a subquery over a group's companies.
 * The parameterised list combines checked fields, common clauses, recent/new columns and an
 * optional single-company filter from ListeParam_Id_Societe. Lookups report results through a bool
 * with ref or result fields, or through a return value where -1 or null means nothing found.
 */
using System;
using System.Collections.Generic;
using System.Data;
using CalreVo.Data;
using ReflexClient.Common;

namespace ReflexClient.DataLayer
{
    // Accès aux sociétés (table crmd_societe).
    public class claDataSociete : claDataEntity
    {
        private claDataAdapter _oDA_Detail;
        /// <summary>
        /// Starts at -1, and any value of 0 or less leaves the parameterised list unfiltered. It
        /// stays set on the instance across calls until it is changed.
        /// </summary>
        private int _ListeParam_Id_Societe = -1;

        // Colonnes des listes de sociétés (dsSociete1) et leurs libellés.
        private const string c_Select_Liste = "SELECT s.id_societe, s.annule, s.lib_societe, s.cod_pays, s.ville, s.code_postal, s.favori, s.id_potentiel,"
            + " s.id_commercial, s.id_commercial_2, s.id_commercial_3, s.id_groupe, s.id_type_relation, g.lib_groupe, sg.lib_sect_geo"
            + " FROM crmd_societe s LEFT JOIN crmd_groupe g ON g.id_groupe = s.id_groupe LEFT JOIN crmp_sect_geo sg ON sg.id_sect_geo = s.id_sect_geo";

        // Sociétés citées comme concurrentes ou partenaires dans les opportunités des sociétés choisies.
        private const string c_Where_Concurrents = " WHERE s.id_societe IN (SELECT c.id_societe FROM crmd_opport_conc c INNER JOIN crmd_opport_info o ON o.id_opport = c.id_opport WHERE c.annule = 0 AND o.id_societe IN ({0}))";
        private const string c_Where_Partenaires = " WHERE s.id_societe IN (SELECT p.id_societe FROM crmd_opport_part p INNER JOIN crmd_opport_info o ON o.id_opport = p.id_opport WHERE p.annule = 0 AND o.id_societe IN ({0}))";
        /// <summary>
        /// Parameter name shared by the detail select, the lookups and the competitor/partner
        /// templates. It must match the name the select parameter gets from the id_societe column.
        /// </summary>
        private const string c_Societe = "@id_societe";
        private const string c_Societes_Du_Groupe = "SELECT id_societe FROM crmd_societe WHERE id_groupe = @id_groupe";

        /// <summary>
        /// The base class receives the crmd_societe schema entry, which supplies the alias and key
        /// column used by the parameterised list.
        /// </summary>
        public claDataSociete(byte p_Id_env, claUserInfo p_UserInfo, claDataBaseReflex p_Base)
            : base(p_Id_env, p_UserInfo, p_Base, eSchemaTable.crmd_societe)
        {
            Construire_SQL_Ligne_Detail();
        }

        /// <summary>Limite la liste paramétrable à une société (si > 0).</summary>
        public int ListeParam_Id_Societe
        {
            get { return _ListeParam_Id_Societe; }
            set { _ListeParam_Id_Societe = value; }
        }

        // Detail : lecture et écriture d'une société
        private void Construire_SQL_Ligne_Detail()
        {
            dsSociete0.crmd_societeDataTable dt = new dsSociete0.crmd_societeDataTable();
            // Environment, id, and creation user and date are registered only for insert. The loop
            // keeps them out of the write parameters, so they are set once when the company is
            // created.
            DataColumn[] l_Insertion = { dt.id_envColumn, dt.id_societeColumn, dt.id_user_creationColumn, dt.date_creationColumn };

            _oDA_Detail = _oDataObjectProvider.NewDataAdapter();
            _oDA_Detail.AddTableMappings("crmd_societe");
            _oDA_Detail.AddSelectParameter(dt.id_societeColumn, false);
            _oDA_Detail.SelectText = "SELECT * FROM crmd_societe WHERE id_societe = @id_societe";

            foreach (DataColumn col in dt.Columns)
            {
                // IndexOf matches by reference, which works because l_Insertion was filled from
                // this same dt.
                if (Array.IndexOf(l_Insertion, col) < 0) _oDA_Detail.AddWriteParameter(col, false);
            }
            foreach (DataColumn col in l_Insertion) _oDA_Detail.AddInsertParameter(col, false);
            _oDA_Detail.AddWhereParameter(dt.id_societeColumn, false);
            _oDA_Detail.BuildWriteCommands();
        }

        public bool Fill_Detail_Societe(dsSociete0 ds, int p_id_societe)
        {
            f_Raz_Result();
            // The value replaces whatever the previous call set on the reused adapter.
            _oDA_Detail.set_SelectParameters(c_Societe, p_id_societe);
            if (_oDA_Detail.Fill(ds)) return true;
            f_Catch_Error(_oDA_Detail.ErrorMsg, _oDA_Detail.SelectText, "Fill_Detail_Societe", p_id_societe.ToString());
            return false;
        }

        public bool Update_Detail_Societe(dsSociete0 ds)
        {
            f_Raz_Result();
            if (_oDA_Detail.Update(ds)) return true;
            // A deleted row's fields can't be read, so for a deleted or empty first row the id is
            // logged as empty.
            f_Catch_Error(_oDA_Detail.ErrorMsg, "", "Update_Detail_Societe",
                ds.crmd_societe.Count > 0 && ds.crmd_societe[0].RowState != DataRowState.Deleted ? ds.crmd_societe[0].id_societe.ToString() : "");
            return false;
        }

        public bool Update_Code_ERP(int p_id_societe, string p_cod_societe_erp)
        {
            f_Raz_Result();
            // A direct UPDATE of the one column that bypasses the detail adapter, so a dsSociete0
            // already loaded keeps the old code until it is filled again.
            return fa_Executer("Update_Code_ERP", p_id_societe.ToString(),
                "UPDATE crmd_societe SET cod_societe_erp = @cod_societe_erp WHERE id_societe = @id_societe",
                ("@cod_societe_erp", eDataType.String, p_cod_societe_erp), (c_Societe, eDataType.Integer, p_id_societe));
        }

        #region Listes

        public void Fill_Liste_Societes(dsSociete1 ds)
        {
            f_Raz_Result();
            // id_societe > 0 leaves out rows whose id is zero or negative.
            fa_Remplir(ds, "Fill_Liste_Societes", c_Select_Liste + " WHERE s.id_env = @id_env AND s.id_societe > 0", "crmd_societe",
                ("@id_env", eDataType.Tinyint, _Id_env));
        }

        public void Fill_Liste_Concurrents(dsSociete1 ds, int p_id_societe)
        {
            f_Raz_Result();
            // Formatting with c_Societe gives '... AND o.id_societe IN (@id_societe))', so one
            // parameter drives the subquery. Competitor lines with annule other than 0 are
            // skipped.
            fa_Remplir(ds, "Fill_Liste_Concurrents", c_Select_Liste + string.Format(c_Where_Concurrents, c_Societe), "crmd_societe",
                (c_Societe, eDataType.Integer, p_id_societe));
        }

        public void Fill_Liste_Partenaires(dsSociete1 ds, int p_id_societe)
        {
            f_Raz_Result();
            // Same shape as the competitors, read from crmd_opport_part instead of
            // crmd_opport_conc.
            fa_Remplir(ds, "Fill_Liste_Partenaires", c_Select_Liste + string.Format(c_Where_Partenaires, c_Societe), "crmd_societe",
                (c_Societe, eDataType.Integer, p_id_societe));
        }

        public void Fill_Liste_Concurrents_Groupe(dsSociete1 ds, int p_id_groupe)
        {
            f_Raz_Result();
            // Collects competitors from the opportunities of every company in the group, through
            // the subquery in c_Societes_Du_Groupe.
            fa_Remplir(ds, "Fill_Liste_Concurrents_Groupe", c_Select_Liste + string.Format(c_Where_Concurrents, c_Societes_Du_Groupe), "crmd_societe",
                ("@id_groupe", eDataType.Integer, p_id_groupe));
        }

        public void Fill_Liste_Partenaires_Groupe(dsSociete1 ds, int p_id_groupe)
        {
            f_Raz_Result();
            fa_Remplir(ds, "Fill_Liste_Partenaires_Groupe", c_Select_Liste + string.Format(c_Where_Partenaires, c_Societes_Du_Groupe), "crmd_societe",
                ("@id_groupe", eDataType.Integer, p_id_groupe));
        }

        /// <summary>
        /// Liste paramétrable : les champs cochés de dt_Champs, les colonnes récent/nouveau, avec le filtre, les annulées ou non, et
        /// éventuellement une seule société (ListeParam_Id_Societe).
        /// </summary>
        public void Fill_Liste_Parametrable_Societes(DataSet ds, eDemandeRequeteSQL p_Demande_Requete)
        {
            // A new request is built on each call, so nothing from an earlier list is carried
            // over.
            claRequeteSQL oRequete = new claRequeteSQL();

            f_Raz_Result();
            // The steps run in this order, each adding its part to the same request before
            // fa_ListeParam_Lancer_Requete sends it.
            oRequete.ListeParam_Ajouter_Champs_Simples(_dt_Champs, new dsSociete0.crmd_societeDataTable(), new List<string>(), _oSchemaTable.Alias_Table);
            fa_ListeParam_Construire_SQL_Commun(ref oRequete);
            fa_Construire_SQL_Recent_Nouveau(ref oRequete, _oSchemaTable.Alias_Table);
            if (_ListeParam_Id_Societe > 0)
            {
                // The id is an int written straight into the clause. With alias A, key column K
                // and id 42, the condition is (A.K = 42).
                oRequete.AddWhere(string.Format("({0}.{1} = {2})", _oSchemaTable.Alias_Table, _oSchemaTable.Col_Cle, _ListeParam_Id_Societe));
            }
            fa_ListeParam_Lancer_Requete(ds, p_Demande_Requete, oRequete);
        }

        #endregion

        #region Lectures

        public bool Count_ByIdGroupe(int p_id_groupe)
        {
            return fa_Compter("Count_ByIdGroupe", p_id_groupe.ToString(),
                "SELECT COUNT(*) FROM crmd_societe WHERE id_groupe = @id_groupe", ("@id_groupe", eDataType.Integer, p_id_groupe));
        }

        /// <summary>Id de la société de l'environnement qui porte ce nom (casse ignorée), 0 si aucune.</summary>
        public bool GetId_ByLibelle(string p_lib_societe)
        {
            // UPPER on both sides makes the comparison case-insensitive. When several companies
            // share the name, TOP 1 with ORDER BY id_societe returns the lowest id.
            return fa_Lire_Id("GetId_ByLibelle", p_lib_societe,
                "SELECT TOP 1 id_societe FROM crmd_societe WHERE id_env = @id_env AND UPPER(lib_societe) = UPPER(@lib_societe) ORDER BY id_societe",
                ("@id_env", eDataType.Tinyint, _Id_env), ("@lib_societe", eDataType.String, p_lib_societe));
        }

        public bool Get_Lib_Societe(int p_id_societe)
        {
            f_Raz_Result();
            // Cleared first so that a failed read or an unknown company leaves an empty name.
            _Result_Libelle = "";
            if (!fa_Lire_Valeur(out object oValeur, "Get_Lib_Societe", p_id_societe.ToString(),
                "SELECT lib_societe FROM crmd_societe WHERE id_societe = @id_societe", (c_Societe, eDataType.Integer, p_id_societe))) return false;
            // A null value leaves the name empty.
            if (oValeur != null) _Result_Libelle = oValeur.ToString();
            return true;
        }

        public bool Get_Type_Relation(int p_id_societe)
        {
            // The value read is the relation type, not a company id, even though it goes through
            // fa_Lire_Id.
            return fa_Lire_Id("Get_Type_Relation", p_id_societe.ToString(),
                "SELECT id_type_relation FROM crmd_societe WHERE id_societe = @id_societe", (c_Societe, eDataType.Integer, p_id_societe));
        }

        /// <summary>La société (nom, ville, groupe), ou null si elle n'existe pas.</summary>
        public claElementSociete Get_Element_Societe(int p_id_societe)
        {
            claElementSociete oElement = null;
            f_Raz_Result();
            claDataReader oReader = fa_Lecteur("SELECT s.id_societe, s.lib_societe, s.ville, s.id_groupe, g.lib_groupe FROM crmd_societe s"
                + " LEFT JOIN crmd_groupe g ON g.id_groupe = s.id_groupe WHERE s.id_societe = @id_societe", (c_Societe, eDataType.Integer, p_id_societe));
            // A failed query and an unknown id both return null; only the failure is reported
            // through f_Catch_Error.
            if (!oReader.ExecuteReader())
            {
                f_Catch_Error(oReader.ErrorMsg, oReader.CommandText, "Get_Element_Societe", p_id_societe.ToString());
                return null;
            }
            if (oReader.Read())
            {
                // A null name, town or group label becomes an empty string, and a null group id
                // becomes 0.
                oElement = new claElementSociete(oReader.GetInt32(0), oReader.IsDBNull(1) ? "" : oReader.GetString(1));
                oElement.Ville = oReader.IsDBNull(2) ? "" : oReader.GetString(2);
                oElement.Id_groupe = oReader.IsDBNull(3) ? 0 : oReader.GetInt32(3);
                oElement.Lib_groupe = oReader.IsDBNull(4) ? "" : oReader.GetString(4);
            }
            oReader.Close();
            return oElement;
        }

        /// <summary>
        /// La société de l'environnement qui porte ce code ERP (une active de préférence) : true si trouvée,
        /// avec son id et si elle est annulée.
        /// </summary>
        public bool Get_Societe_By_CodeERP(int p_id_env, string p_cod_societe_erp, ref int p_id_societe, ref bool p_annule)
        {
            bool l_Trouve = false;
            f_Raz_Result();
            // Uses the p_id_env argument, not the instance's environment. ORDER BY annule puts
            // active rows first: with id 7 cancelled and id 9 active for the same code, 9 is
            // returned with p_annule false.
            claDataReader oReader = fa_Lecteur("SELECT TOP 1 id_societe, annule FROM crmd_societe WHERE id_env = @id_env AND cod_societe_erp = @cod_societe_erp ORDER BY annule, id_societe",
                ("@id_env", eDataType.Tinyint, p_id_env), ("@cod_societe_erp", eDataType.String, p_cod_societe_erp));
            if (!oReader.ExecuteReader())
            {
                f_Catch_Error(oReader.ErrorMsg, oReader.CommandText, "Get_Societe_By_CodeERP", p_cod_societe_erp);
                return false;
            }
            // The ref arguments change only when a row is found. Otherwise they keep the caller's
            // values, and false is returned, as it also is on error.
            if (oReader.Read())
            {
                p_id_societe = oReader.GetInt32(0);
                p_annule = !oReader.IsDBNull(1) && oReader.GetBoolean(1);
                l_Trouve = true;
            }
            oReader.Close();
            return l_Trouve;
        }

        /// <summary>La société active dont le site web est sur ce domaine, -1 si aucune.</summary>
        public int Get_Id_Societe_By_Nom_Domaine_Site_Web(string p_nomDomaine)
        {
            return f_Id_Societe_Par_Domaine("Get_Id_Societe_By_Nom_Domaine_Site_Web",
                "SELECT TOP 1 id_societe FROM crmd_societe WHERE id_env = @id_env AND annule = 0 AND id_societe > 0"
                + " AND site_web LIKE '%' + @domaine + '%' ORDER BY id_societe", p_nomDomaine);
        }

        /// <summary>La société active dont l'adresse e-mail est sur ce domaine, -1 si aucune.</summary>
        public int Get_Id_Societe_By_Nom_Domaine_Email(string p_nomDomaine)
        {
            return f_Id_Societe_Par_Domaine("Get_Id_Societe_By_Nom_Domaine_Email",
                "SELECT TOP 1 id_societe FROM crmd_societe WHERE id_env = @id_env AND annule = 0 AND id_societe > 0 AND email LIKE '%@' + @domaine ORDER BY id_societe",
                p_nomDomaine);
        }

        /// <summary>La société active d'un contact actif dont l'adresse e-mail est sur ce domaine, -1 si aucune.</summary>
        public int Get_Id_Societe_By_Nom_Domaine_Email_Contacts(string p_nomDomaine)
        {
            // Both the contact and its company must be active, and the lowest matching company id
            // wins.
            return f_Id_Societe_Par_Domaine("Get_Id_Societe_By_Nom_Domaine_Email_Contacts",
                "SELECT TOP 1 s.id_societe FROM crmd_contact c INNER JOIN crmd_societe s ON s.id_societe = c.id_societe"
                + " WHERE s.id_env = @id_env AND s.annule = 0 AND s.id_societe > 0 AND c.annule = 0 AND c.email_pro LIKE '%@' + @domaine ORDER BY s.id_societe",
                p_nomDomaine);
        }

        private int f_Id_Societe_Par_Domaine(string p_Action, string p_Sql, string p_nomDomaine)
        {
            f_Raz_Result();
            // A failed read and a missing row both give -1. A found value is converted to int.
            if (!fa_Lire_Valeur(out object oValeur, p_Action, p_nomDomaine, p_Sql,
                ("@id_env", eDataType.Tinyint, _Id_env), ("@domaine", eDataType.String, p_nomDomaine))) return -1;
            return oValeur == null ? -1 : Convert.ToInt32(oValeur);
        }

        #endregion
    }
}
