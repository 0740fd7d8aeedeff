/*
 * Reads and writes rows of crmd_opport_part, the partner entries attached to an opportunity, for
 * one environment. The constructor prepares two adapters: a list adapter whose large query joins
 * lookup tables and a visibility subquery to fill dsOpportPart1, and a detail adapter that selects
 * one row by key and builds write commands for dsOpportPart0. The Fill and Update methods go
 * through these adapters, while the lookup, count and delete methods each build a one-off command.
 * Lookups and counts clear the inherited result fields first and leave their answer in _Result_Id
 * or _Result_Count. Errors are reported through f_Catch_Error with a false or 0 return, except the
 * list fill, which calls f_Throw_Error.
 */
using System;
using System.Windows;
using CalreVo.Data;
using ReflexClient.Common;

namespace ReflexClient.DataLayer
{
    /// <summary>Classe de gestion des opportunités</summary>
    public class claDataOpportPart:claDataAccess4
    {
        /// <summary>
        /// Both adapters map to the table name OPPORT_PART; the list one fills dsOpportPart1 and
        /// the detail one reads and writes dsOpportPart0.
        /// </summary>
        private claDataAdapter oAdapterliste, oAdapterdetail;

        /// <summary>
        /// The base constructor runs before this body, so both Init methods can already use the
        /// inherited _oDataObjectProvider.
        /// </summary>
        public claDataOpportPart(Byte p_Id_env, claDataBaseReflex p_Base) : base(p_Id_env, p_Base)
        {
            InitAdapterListe();
            InitAdapterDetail();
        }

        #region "Initialisations générales"

        /// <summary>
        /// The query is built in five appended pieces: display columns plus top.*, the joins, a
        /// visibility subquery, a WHERE with a marker, and a UNION branch shaped like the first.
        /// </summary>
        private void InitAdapterListe()
        {
            oAdapterliste = _oDataObjectProvider.NewDataAdapter();

            // Setup Sélection
            oAdapterliste.SelectText = "SELECTts.mnemo, " +
                "	tps.pourc, " +
                "	tt.mnemo AS mnemo_type, " +
                "	[user].userid as userid_quotation, " +
                "	tso.nom manager_name, " +
                "	opp_top.nom top_name, " +
                "	tc.account_name customer_site, " +
                "	tso.site_name behalf_of, " +
                "	top.* ";
            // Most joins are LEFT, so a part with no manager, parent opportunity, status or
            // probability still comes back with nulls in those columns. The user join is INNER, so
            // a row only appears if its quotation user exists in the same environment.
            oAdapterliste.SelectText += "FROM crmd_opport_part top " +
                "INNER JOIN ac_user [user] ON top.id_userid_quotation = [user].id_user AND [user].id_env = top.id_env " +
                "LEFT JOIN ad_society tso ON top.id_manager = tso.id_societe AND tso.id_env = top.id_env " +
                "LEFT JOIN crmd_opport opp_top ON top.id_opport_top = opp_top.id_opport AND opp_top.id_env = top.id_env " +
                "LEFT JOIN crmd_contact tc ON opp_top.id_representee_site = tc.id_contact AND tc.id_env = top.id_env " +
                "LEFT JOIN ad_society tso ON top.id_representee_site = tso.id_societe AND tso.id_env = top.id_env " +
                "LEFT JOIN ts_operationnelle ts ON top.id_statut = ts.id_statut AND ts.id_env = top.id_env " +
                "LEFT JOIN td_proba p ON top.id_proba = p.id_proba " +
                "LEFT JOIN ts_operationnelle ts ON top.id_statut = ts.id_statut " +
                "LEFT JOIN ts_type_proba tp ON p.id_type_proba = tp.id_type_proba " +
                "LEFT JOIN ts_operationnelle ts ON p.id_statut = ts.id_statut " +
                "LEFT JOIN td_type_part tt ON p.id_part_type = tt.id_type_part ";
            // The subquery keeps at most one visibility row because of top 1 with order by
            // id_hparent_part desc. The INNER JOIN on id_opport_part then drops every part row not
            // matched by that row.
            oAdapterliste.SelectText += "INNER JOIN (select top 1 ts.id_opport_part, p.datecreation, ts.id_hparent_part " +
                           "from ts_visibilite_part ts inner join ad_role r on r.id_role = ts.id_role " +
                            "left join ad_role_user ru on r.id_role = ru.id_role and ru.id_user =687 and ts.id_env = r.id_env and ru.id_env=ts.id_env " +
                            "inner join crmd_opport_part p on p.id_opport_part = ts.id_opport_part " +
                            "where 1=1 and 2/*@@GROUPUSER*/=2 and ((p.read_right_mask & 2 <>0 " +
                            "and (p.read_right_role_set=0 or p.read_right_role_set = r.idref and ru.id_user is not null ) ) " +
                            "or (r.idref = (select r2.idref from ad_user u inner join ad_role r2 on r2.id_role = u.id_role where u.id_user= 687 )) ) and ds.id_env = 9 " +
                            "group by ts.id_opport_part, p.datecreation,ts.id_hparent_part " +
                            "order by ts.id_hparent_part desc) itop ON top.id_opport_part = itop.id_opport_part ";
            // WHERE 1 = 1 lets the condition that follows begin with AND. UNION comes right after
            // the marker, so the marker text ends the first branch's condition.
            oAdapterliste.SelectText += "WHERE 1 = 1 " +
                "AND @@WHereOpport_Part	UNION ";
            // This branch returns a single space or null in each display column plus
            // crmd_opport_part.*, so it has the same columns as the first branch. It only matches
            // rows whose id_opport_part is null. Each piece like "'" + " " + "'" yields the SQL
            // literal ' '.
            oAdapterliste.SelectText += "(SELECT '" + " " + "' AS mnemo, " +
                        "null AS pourc, " +
                        "'" + " " + "' AS mnemo_type, " +
                        "'" + " " + "' AS userid_quotation, " +
                        "'" + " " + "' AS manager_name, " +
                        "'" + " " + "' AS top_name, " +
                        "'" + " " + "' AS customer_site, " +
                        "'" + " " + "' AS behalf_of, " +
                        "crmd_opport_part.* " +
                        "FROM crmd_opport_part " +
                        "WHERE id_opport_part IS NULL) ";
            // Placed after the UNION, this ORDER BY sorts the combined result of both branches.
            oAdapterliste.SelectText += "ORDER BY id_opport_part";
            // Fill_Liste_Opport_Part sets this parameter's value before each fill.
            oAdapterliste.AddSelectParameter("@id_opport", "id_opport", eDataType.Integer, false);

            oAdapterliste.AddTableMappings("OPPORT_PART");
        }

        private void InitAdapterDetail()
        {
            oAdapterdetail = _oDataObjectProvider.NewDataAdapter();

            // The detail adapter uses the same table mapping name as the list adapter.
            oAdapterdetail.AddTableMappings("OPPORT_PART");

            // Setup Sélection
            oAdapterdetail.AddSelectParameter("@id_opport_part", "id_opport_part", eDataType.Integer, false);
            // Returns at most the one row whose key equals the value set in
            // Fill_Detail_Opport_Part.
            oAdapterdetail.SelectText = "SELECT * FROM crmd_opport_part WHERE id_opport_part=@id_opport_part";

            // Setup Ecriture
            oAdapterdetail.AddWriteParameter("@annule", "annule", eDataType.Boolean, false);
            oAdapterdetail.AddWriteParameter("@objet_part", "objet_part", eDataType.String, false);
            oAdapterdetail.AddWriteParameter("@id_societe", "id_societe", eDataType.Integer, false);
            oAdapterdetail.AddWriteParameter("@memo_part", "memo_part", eDataType.Text, false);
            oAdapterdetail.AddWriteParameter("@id_contact", "id_contact", eDataType.Integer, false);
            oAdapterdetail.AddInsertParameter("@id_opport_part", "id_opport_part", eDataType.Integer, false);
            oAdapterdetail.AddInsertParameter("@id_opport", "id_opport", eDataType.Integer, false);
            oAdapterdetail.AddInsertParameter("@id_env", "id_env", eDataType.Tinyint, false);
            // The key is also registered as the where parameter for the write commands.
            oAdapterdetail.AddWhereParameter("@id_opport_part", "id_opport_part", eDataType.Integer, false);

            // BuildWriteCommands is called once all select, write, insert and where parameters are
            // registered.
            oAdapterdetail.BuildWriteCommands();
        }

        #endregion

        /// <summary>
        /// Mise à jour de l'ensemble des champs de la structure de données
        /// </summary>
        /// <param name="Row">Enregistrement à traiter</param>
        public void Init_Row_Opport_Part(dsOpportPart0.crmd_opport_partRow Row)
        {
            // The row takes the environment of this instance. Every column the detail adapter
            // writes or inserts gets a non-null starting value: 0 for ids, false for annule, empty
            // text for the strings.
            Row.id_env = _Id_env;
            Row.id_opport_part = 0;
            Row.annule = false;
            Row.id_opport = 0;
            Row.objet_part = "";
            Row.id_societe = 0;
            Row.id_contact = 0;
            Row.memo_part = "";
        }

        /// <summary>
        /// Lecture du détail d'une opportunité
        /// </summary>
        /// <param name="ds">Dataset du détail</param>
        /// <param name="p_id_Opport_Part">Id de la opportunité</param>
        /// <returns></returns>
        public bool Fill_Detail_Opport_Part(dsOpportPart0 ds, int p_id_Opport_Part)
        {
            // The constructor already builds the adapter, so this only rebuilds it if the field
            // has become null.
            if (oAdapterdetail == null)
                InitAdapterDetail();

            oAdapterdetail.set_SelectParameters("@id_opport_part", p_id_Opport_Part);
            // On failure the adapter error, the select text and the requested id are passed to
            // f_Catch_Error, and false is returned without an exception.
            if (oAdapterdetail.Fill(ds) == false)
            {
                f_Catch_Error(oAdapterdetail.ErrorMsg, oAdapterdetail.SelectText, "Fill_Detail_Opport_Part()", p_id_Opport_Part.ToString());
                return false;
            }
            return true;
        }

        /// <summary>
        /// Mise à jour de l'opportunité
        /// </summary>
        /// <param name="ds">Dataset avec l'opportunité a mettre à jour</param>
        /// <returns></returns>
        public bool Update_Detail_Opport_Part(dsOpportPart0 ds)
        {
            if (oAdapterdetail == null)
                InitAdapterDetail();

            // Update sends the changes in ds through the commands built by BuildWriteCommands. On
            // error no SQL text is passed to f_Catch_Error, only the adapter message.
            if (oAdapterdetail.Update(ds) == false)
            {
                f_Catch_Error(oAdapterdetail.ErrorMsg, "", "Update_Detail_Opport_Part()", "");
                return false;
            }
            return true;
        }

        /// <summary>
        /// Lecture de la liste des opportunités
        /// </summary>
        /// <param name="ds">Dataset de la liste</param>
        /// <param name="p_id_opport">Id de l'opportunité recherché</param>
        public void Fill_Liste_Opport_Part(dsOpportPart1 ds, int p_id_opport)
        {
            // Unlike the detail methods, this method returns nothing, and a failed fill goes to
            // f_Throw_Error instead of f_Catch_Error.
            if (oAdapterliste == null)
                InitAdapterListe();

            oAdapterliste.set_SelectParameters("@id_opport", p_id_opport);
            if (oAdapterliste.Fill(ds) == false)
                f_Throw_Error(oAdapterliste.ErrorMsg, oAdapterliste.SelectText, "Fill_Liste_Opport_Part()", p_id_opport.ToString());
        }

        /// <summary>
        /// Effacement physique d'une opportunité
        /// </summary>
        /// <param name="p_id_Opport_Part">Id de la opportunité</param>
        /// <returns></returns>
        public bool Remove_Opport_Part(int p_id_Opport_Part)
        {
            claDataCommand oCmd = _oDataObjectProvider.NewDataCommand();
            // The id is an int concatenated into the text. Rows are matched on id_opport_part
            // only, with no id_env condition.
            oCmd.CommandText = "DELETE crmd_opport_part WHERE id_opport_part = " + p_id_Opport_Part.ToString();
            if (oCmd.ExecuteNonQuery() == false)
            { f_Catch_Error(oCmd.ErrorMsg, "", "Remove_Opport_Part()", p_id_Opport_Part.ToString());  return false; }

            return true;
        }

        /// <summary>
        /// Contrôle de l'existence de la opportunité par mnémo
        /// </summary>
        /// <param name="p_Objet">mnemo en clef logique</param>
        /// <returns>True si la lecture a réussi
        /// False en cas d'erreur base</returns>
        public bool GetId_ByObjet(string p_Objet)
        {
            claDataCommand oCmd = _oDataObjectProvider.NewDataCommand();

            // f_Raz_Result runs before the query, so a not-found case leaves _Result_Id as
            // f_Raz_Result set it, not as a value from an earlier call.
            f_Raz_Result();
            // The stored objet_part is compared with the upper-cased input with quotes doubled,
            // for example l'an becomes 'L''AN'. The search is limited to this instance's
            // environment.
            oCmd.CommandText = "SELECT id_opport_part FROM crmd_opport_part WHERE objet_part='" + p_Objet.ToUpper().Replace("'", "''") + "' AND id_env=" + _Id_env.ToString() + "";
            if (oCmd.ExecuteScalar() == false)
            { f_Catch_Error(oCmd.ErrorMsg, oCmd.CommandText, "GetId_ByObjet()", p_Objet); return false; }

            // The return value only tells whether the query ran. Whether a match was found is read
            // from _Result_Id.
            if (oCmd.NotFound == false)
                _Result_Id = (int)oCmd.Result;

            return true;
        }

        public bool GetIdSociete_ByOpport(int p_id_opport)
        {
            claDataCommand oCmd = _oDataObjectProvider.NewDataCommand();

            f_Raz_Result();
            // Filters on the parent opportunity only. _Result_Id receives whichever id_societe the
            // command returns.
            oCmd.CommandText = "SELECT id_societe FROM crmd_opport_part WHERE id_opport=" + p_id_opport.ToString();
            if (oCmd.ExecuteScalar() == false)
            { f_Catch_Error(oCmd.ErrorMsg, oCmd.CommandText, "GetIdSociete_ByOpport()", p_id_opport.ToString()); return false; }

            if (oCmd.NotFound == false)
                _Result_Id = (int)oCmd.Result;

            return true;
        }

        public int Count_BySociete(int p_Id_Societe)
        {
            claDataCommand oCmd = _oDataObjectProvider.NewDataCommand();
            f_Raz_Result();
            oCmd.CommandText = "SELECT COUNT(*) FROM crmd_opport_part WHERE id_societe=" + p_Id_Societe.ToString() + "";
            // On error 0 is returned. On success the count goes to _Result_Count and the method
            // returns -1, so callers read the number from _Result_Count.
            if (oCmd.ExecuteScalar() == false)
                { f_Catch_Error(oCmd.ErrorMsg, oCmd.CommandText, "Count_BySociete()", p_Id_Societe.ToString()); return 0; }

            _Result_Count = (int)oCmd.Result;
            return -1;
        }

        public int Count_ByOpport_Societe(int p_Id_Opport, int p_Id_Societe, int p_Id_Opport_part_exclu)
        {
            claDataCommand oCmd = _oDataObjectProvider.NewDataCommand();
            f_Raz_Result();
            // Counts parts of one company on one opportunity, skipping one part id. For example,
            // opportunity 5, company 3 and excluded part 12 give WHERE id_societe=3 AND
            // id_opport=5 AND id_opport_part !=12.
            oCmd.CommandText = "SELECT COUNT(*) FROM crmd_opport_part WHERE id_societe=" + p_Id_Societe.ToString() +
                " AND id_opport=" + p_Id_Opport.ToString() + " AND id_opport_part !=" + p_Id_Opport_part_exclu.ToString() + "";
            if (oCmd.ExecuteScalar() == false)
                { f_Catch_Error(oCmd.ErrorMsg, oCmd.CommandText, "Count_BySociete()", p_Id_Societe.ToString()); return 0; }

            // As in Count_BySociete, success returns -1 with the count in _Result_Count, and an
            // error returns 0.
            _Result_Count = (int)oCmd.Result;
            return -1;
        }

        /// <summary>Nombre de fiches partenaires actives qui citent le contact (Result_Count).</summary>
        public bool Count_ByContact(int p_id_contact)
        {
            // Unlike the other counts, the contact id is passed as a typed @id_contact parameter
            // tuple rather than concatenated into the SQL text, and rows with annule set are
            // excluded.
            return fa_Compter("Count_ByContact", p_id_contact.ToString(),
                "SELECT COUNT(*) FROM crmd_opport_part WHERE id_contact = @id_contact AND annule = 0", ("@id_contact", CalreVo.Data.eDataType.Integer, p_id_contact));
        }
    }
}
