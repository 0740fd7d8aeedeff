/*
 * Loads and saves task rows of crm table crmd_tache and builds the SQL behind the agenda,
 * unplanned-task, parametrable-list and sync views. The constructor runs Init, which builds one
 * adapter keyed on id_tache. Fill_Detail_Tache and Update_Detail_tache both reuse that adapter.
 * The list methods instead concatenate SQL into fresh fill adapters, or into a claRequeteSQL
 * object assembled step by step and run by fa_ListeParam_Lancer_Requete. Every public operation
 * first calls f_Raz_Result, so error and result state always describe the latest call.
 */
using System;
using System.Data;
using System.Collections.Generic;
using System.Reflection;
using System.Linq;
using ReflexClient.Common;
using CalreVo.Data;

namespace ReflexClient.DataLayer
{
    /// <summary>
    /// Colonnes de la tâche nommées dans les requêtes
    /// </summary>
    public enum eTache
    {
        /// <summary>
        /// Members are turned into SQL column names through nameof, so each member name must match
        /// its column spelling exactly or the generated SQL breaks.
        /// </summary>
        id_tache,
        sujet,
        start_date,
        nbr_ressource
    }

    public partial class claDataTache : claDataEntity
    {
        #region dm variables
        #endregion

        #region dm class events
        #endregion

        #region new Delete Save
        claDataAdapter _oDataAdapter;
        /// <summary>
        /// Init must run here because Fill_Detail_Tache and Update_Detail_tache use _oDataAdapter
        /// without checking whether it exists.
        /// </summary>
        public claDataTache (byte p_Id_env, claUserInfo p_UserInfo, claDataBaseReflex p_Base): base(p_Id_env, p_UserInfo,p_Base, eSchemaTable.crmd_tache)
        {
            Init();
        }

        private void Init()
        {
            // The typed table is never filled. Only its table name and column list are read to
            // declare the adapter's mappings and parameters.
            var t_Tache = new dsTache0.crmd_tacheDataTable();

            _oDataAdapter = _oDataObjectProvider.NewDataAdapter();
            _oDataAdapter.AddTableMappings(t_Tache.TableName);
            _oDataAdapter.SelectText = "SELECT * FROM crmd_tache WHERE id_tache = @id_tache";
            _oDataAdapter.AddSelectParameter("@id_tache", "id_tache", eDataType.Integer, false);
            // id_tache is added only as an insert value and as the WHERE key, while every other
            // column becomes a write parameter. Updates therefore locate the row by id_tache and
            // never rewrite the key itself.
            foreach (DataColumn colonne in t_Tache.Columns)
            {
                if (colonne == t_Tache.id_tacheColumn)
                {
                    _oDataAdapter.AddInsertParameter(colonne, false);
                    _oDataAdapter.AddWhereParameter(colonne, false);
                }
                else
                {
                    _oDataAdapter.AddWriteParameter(colonne, false);
                }
            }
            // Must come after the loop, since the write commands are generated from the parameters
            // declared above it.
            _oDataAdapter.BuildWriteCommands();
        }

        #endregion

        #region Fill

        /// <summary>
        /// The SQL is assembled by plain concatenation, and the dates are inlined as literals
        /// through SQLvalue_Date rather than bound as parameters.
        /// </summary>
        public void Fill_Liste_Page_agenda(dsAgendaEvt1 ds, Int16 p_id_user_agenda, DateTime p_date_debut, DateTime p_date_fin)
        {
            var _oDataAdapterSql = _oDataObjectProvider.NewFillAdapter();
            f_Raz_Result();
            var cStart = _oDataObjectProvider.SQLvalue_Date(p_date_debut);
            var cEnd = _oDataObjectProvider.SQLvalue_Date(p_date_fin);
            var cParams = string.Format("", (byte)0, (byte)1, (byte)2);
            Int16 id_table = (Int16)eSchemaTable.crmd_tache;
            byte id_module = 4;

            _oDataAdapterSql.SelectText = string.Format("", id_table, id_module) + "" + fa_Construire_SQL_Nouveau("") + "";
            _oDataAdapterSql.SelectText = _oDataAdapterSql.SelectText + string.Format("", p_id_user_agenda) + "" + cParams;
            // When a single record is being refreshed, its id filter replaces the period bounds,
            // so cStart and cEnd are not used on that path.
            if (ListeParam_Id_ToRefresh > 0)
            {
                _oDataAdapterSql.SelectText += string.Format("", ListeParam_Id_ToRefresh);
            }
            else
            {
                _oDataAdapterSql.SelectText = _oDataAdapterSql.SelectText + "" + cStart + "" + cEnd;
            }
            _oDataAdapterSql.AddTableMappings("SqlMapping_Liste_Page_agenda");
            // A failed fill throws through f_Throw_Error, unlike Fill_Detail_Tache, which records
            // the error and returns false.
            if (!_oDataAdapterSql.Fill(ds))
            {
                f_Throw_Error(_oDataAdapterSql.ErrorMsg, _oDataAdapterSql.SelectText, MethodBase.GetCurrentMethod().Name, "");
            }
        }
        /// <summary>
        /// Passes an empty exclusion clause, so no task is filtered out beyond what the shared SQL
        /// already restricts.
        /// </summary>
        public void Fill_Liste_Module_Non_planifie(dsAgendaEvt3 ds, Int16 p_id_user_agenda)
        {
            FillTaches_Module_Non_planifie(ds, p_id_user_agenda, fa_Construire_SQL_Nouveau("AS liste_param"), "");
        }

        /// <summary>
        /// p_not_in is appended after the parameter list and before the optional refresh-id filter.
        /// No date range applies here, unlike the agenda page.
        /// </summary>
        private void FillTaches_Module_Non_planifie(dsAgendaEvt3 ds, Int16 p_id_user_agenda, string p_sql_param, string p_not_in)
        {
            var _oDataAdapterSql = _oDataObjectProvider.NewFillAdapter();
            f_Raz_Result();
            var cParams = string.Format("", (byte)0, (byte)1, (byte)2);
            Int16 id_table = (Int16)eSchemaTable.crmd_tache;

            _oDataAdapterSql.SelectText = string.Format("", id_table, p_sql_param) + "" + fa_Construire_SQL_Nouveau("") + "";
            _oDataAdapterSql.SelectText = _oDataAdapterSql.SelectText + string.Format("", p_id_user_agenda) + "" + cParams + "" + p_not_in;
            if (ListeParam_Id_ToRefresh > 0)
            {
                _oDataAdapterSql.SelectText += string.Format("", ListeParam_Id_ToRefresh);
            }
            _oDataAdapterSql.AddTableMappings("SqlMapping_Liste_Module_Non_planifie");
            if (!_oDataAdapterSql.Fill(ds))
            {
                f_Throw_Error(_oDataAdapterSql.ErrorMsg, _oDataAdapterSql.SelectText, MethodBase.GetCurrentMethod().Name, "");
            }
        }
        /// <summary>
        /// Binds the id into the shared adapter and fills the typed dataset. On failure, the id is
        /// passed to f_Catch_Error as context and false is returned instead of throwing.
        /// </summary>
        public bool Fill_Detail_Tache(dsTache0 ds, int p_id_tache)
        {
            f_Raz_Result();
            _oDataAdapter.set_SelectParameters("@id_tache", p_id_tache);
            if (_oDataAdapter.Fill(ds) == false)
            {
                f_Catch_Error(_oDataAdapter.ErrorMsg, _oDataAdapter.SelectText, MethodBase.GetCurrentMethod().Name, p_id_tache.ToString());
                return false;
            }

            return true;
        }
        #endregion Fill

        #region Update
        /// <summary>
        /// Uses the write commands built in Init. On failure the error context reads the first
        /// crmd_tache row, so ds must contain at least one row when Update fails.
        /// </summary>
        public bool Update_Detail_tache(dsTache0 ds)
        {
            f_Raz_Result();
            if (_oDataAdapter.Update(ds) == false)
            {
                f_Catch_Error(_oDataAdapter.ErrorMsg, _oDataAdapter.UpdateText, MethodBase.GetCurrentMethod().Name + "", ds.crmd_tache[0].id_tache.ToString());
                return false;
            }

            return true;
        }

        #endregion Update

        #region Methode Public
        /// <summary>
        /// Returns true whenever the query runs, even if no task matches. _Result_Id is assigned
        /// only when a row exists; otherwise it keeps whatever f_Raz_Result left. The title match
        /// ignores case because both sides are lowercased, the start date must match exactly, and
        /// only the first matching row is read.
        /// </summary>
        public bool GetId_ByTitre_Date(string p_titre, DateTime p_date_debut)
        {
            bool _result = false;
            var oDataReader = _oDataObjectProvider.NewDataReader();
            f_Raz_Result();
            oDataReader.CommandText = "SELECT id_tache FROM crmd_tache WHERE coalesce(deleted,false)=false";
            // Limits the search to non-deleted tasks whose id_tsoc belongs to a non-deleted ts row
            // of a company linked to the current user in vesoc.
            oDataReader.CommandText = oDataReader.CommandText + string.Format(" AND id_tsoc IN (SELECT id_tsoc FROM ts WHERE coalesce(deleted,false)=false AND id_societe IN (SELECT id_societe FROM vesoc WHERE id_user={0}))", _Id_User);
            oDataReader.CommandText = oDataReader.CommandText + " AND ( lower(" + nameof(eTache.sujet) + ") = " + _oDataObjectProvider.SQLvalue_String(p_titre.ToLower()) + ")";
            oDataReader.CommandText = oDataReader.CommandText + " AND (" + nameof(eTache.start_date) + " = " + _oDataObjectProvider.SQLvalue_DateTime(p_date_debut) + ")";
            if (oDataReader.ExecuteReader() == false)
            {
                f_Catch_Error(oDataReader.ErrorMsg, oDataReader.CommandText, "GetId_ByTitre_Date", p_titre + " - " + p_date_debut.ToString());
                // The reader is closed on the failure path too, because this return skips the
                // Close call further down.
                oDataReader.Close();
                return _result;
            }
            if (oDataReader.HasRows == true)
            {
                oDataReader.Read();
                _Result_Id = oDataReader.GetInt32(0);
            }
            _result = true;
            oDataReader.Close();

            return _result;
        }
        #region Liste Parametrable
        /// <summary>
        /// Builds the query in a fixed order: base joins, simple fields, company fields, common
        /// list SQL, field-dependent joins and aliases, then the always-present extra columns, and
        /// finally the agenda restriction before the query runs.
        /// </summary>
        public void Fill_Liste_Parametrable_Taches(DataSet ds, eDemandeRequeteSQL p_Demande_Requete)
        {
            claRequeteSQL _oRequeteSQL;
            List<string> _to_select;
            Int16 id_table;
            DataTable dt_Param_SQL = new dsTache0.crmd_tacheDataTable();
            _oRequeteSQL = new claRequeteSQL();
            _to_select = new List<string>();
            id_table = (Int16)eSchemaTable.crmd_tache;
            f_Raz_Result();
            // The join on id_tache_to is always added, whatever fields are checked.
            _oRequeteSQL.AddJoin("LEFT JOIN crmd_tache_lien ON (crmd_tache_lien.id_tache_to = crmd_tache.id_tache)");
            if (_dt_Champs.FieldChecked(""))
            {
                _oRequeteSQL.AddJoin("LEFT JOIN crmd_tache_lien AS CTL2 ON (CTL2.id_tache_source = crmd_tache.id_tache)");
            }
            _oRequeteSQL.ListeParam_Ajouter_Champs_Simples(_dt_Champs, dt_Param_SQL, _to_select, _oSchemaTable.Alias_Table);
            claDataSocieteHelper.Construire_Requete_Champs_Societe(_dt_Champs, ref _oRequeteSQL, _oSchemaTable.Alias_Table);
            fa_ListeParam_Construire_SQL_Commun(ref _oRequeteSQL);
            #region liaisons
            // The resource count joins crmr_tache and counts its id_user values per task. A task
            // with no resource gives 0 through the LEFT JOIN.
            if (_dt_Champs.FieldChecked(nameof(eTache.nbr_ressource)))
            {
                _oRequeteSQL.AddJoin("LEFT JOIN crmr_tache ON " + _oSchemaTable.Alias_Table + ".id_tache = crmr_tache.id_tache");
                _oRequeteSQL.AddSelectAlias("COUNT(crmr_tache.id_user)", nameof(eTache.nbr_ressource), true);
            }
            if (_dt_Champs.FieldChecked(""))
            {
                _oRequeteSQL.AddSelectAlias("", "", true);
            }
            if (_dt_Champs.FieldChecked(""))
            {
                _oRequeteSQL.AddSelectAlias("", "", true);
            }
            if (_dt_Champs.FieldChecked(""))
            {
                _oRequeteSQL.AddSelectAlias("", "", true);
            }
            if (_dt_Champs.FieldChecked(""))
            {
                _oRequeteSQL.AddSelectAlias("", "", true);
            }
            if (_dt_Champs.FieldChecked(""))
            {
                _oRequeteSQL.AddSelectAlias("", "", true);
            }
            if (_dt_Champs.FieldChecked(""))
            {
                _oRequeteSQL.AddSelect("");
                _oRequeteSQL.AddJoin("");
            }
            if (_dt_Champs.FieldChecked(""))
            {
                _oRequeteSQL.AddSelect("");
                _oRequeteSQL.AddJoin("" + string.Format("", id_table));
            }
            if (_dt_Champs.FieldChecked(""))
            {
                _oRequeteSQL.AddSelect("");
                _oRequeteSQL.AddJoin("" + string.Format("", id_table));
            }
            #endregion liaisons
            #region other
            // description is selected unconditionally, even when that field is not checked.
            _oRequeteSQL.AddSelect("description");
            fa_Construire_SQL_Recent_Nouveau(ref _oRequeteSQL, _oSchemaTable.Alias_Table);
            Construire_SQL_Mes_Taches(ref _oRequeteSQL, "");
            fa_Construire_SQL_Colonne_Mes_Societes(ref _oRequeteSQL, "");
            // Adds a WHERE clause only for users who may not see every agenda; other users get the
            // list unfiltered.
            Construire_SQL_Restriction_Mon_Agenda(ref _oRequeteSQL);
            #endregion other
            fa_ListeParam_Lancer_Requete(ds, p_Demande_Requete, _oRequeteSQL);
        }
        #endregion
        #region Shared query string construction

        /// <summary>
        /// Construction de la requete commun à la colonne mes tâches
        /// Envoi de l'id_user pour une meilleur performance, concaténer une table n'a pas été nécessaire
        /// </summary>
        public void Construire_SQL_Mes_Taches(ref claRequeteSQL p_requete, string p_nom_colonne = "filtre_mes")
        {
            // The CASE yields 6 when the current user appears in crmr_tache for the task and 7
            // otherwise. The user id is inlined into the subquery rather than joined.
            p_requete.AddSelectAlias(string.Format(@"CASE EXISTS(SELECT id_tache FROM crmr_tache WHERE {0}.id_tache=crmr_tache.id_tache 
                                                    AND id_user={1}) WHEN TRUE THEN 6 ELSE 7 END"
                                                   , _oSchemaTable.Alias_Table
                                                   , _oUserInfo.Id_User)
                                                            , p_nom_colonne
                                                            , true);
        }
        /// <summary>
        /// Construction de la requete commun à la colonne Restreindre à mon agenda
        /// </summary>
        public void Construire_SQL_Restriction_Mon_Agenda(ref claRequeteSQL p_requete)
        {
            // Stays empty, and no WHERE clause is added, when the user may see all agendas.
            var where_string = string.Empty;
            if (!_oUserInfo.Voir_Tous_les_Agendas)
            {
                // Keeps tasks where the current user is a resource, or whose destination id_tsoc
                // belongs to one of the user's companies in vesoc.
                where_string =
                    string.Format("(EXISTS(SELECT id_tache FROM crmr_tache WHERE {0}.id_tache=crmr_tache.id_tache AND id_user={1}) OR {2}.id_tsoc_destinataire IN(select id_tsoc from ts where id_societe IN (SELECT id_societe FROM vesoc WHERE id_user={3}))",
                        _oSchemaTable.Alias_Table, _oUserInfo.Id_User, _oSchemaTable.Alias_Table, _oUserInfo.Id_User);
                var filtreUsersPartage = _oUserInfo.Construire_SQL_Users_Partage_Agenda();
                // The shared-agenda filter is appended only when it returns non-blank text, so
                // users without shared agendas keep the two-branch condition alone.
                if (!string.IsNullOrWhiteSpace(filtreUsersPartage))
                {
                    where_string = where_string + "" + _oSchemaTable.Alias_Table + "" + filtreUsersPartage;
                }
                where_string += "";
                p_requete.AddWhere(where_string);
            }
        }

        #endregion
        #endregion

        /// <summary>Tâches planifiées de l'agenda de l'utilisateur connecté à synchroniser sur la période.</summary>
        public void Fill_Liste_Synchro_Agenda(dsAgendaEvt2 ds, DateTime p_date_debut, DateTime p_date_fin)
        {
            // Returns only planned tasks (planifie = 1) of the connected user's agenda that
            // overlap the period. @date_fin is the day after p_date_fin at midnight, so the last
            // day counts in full. For a period from day 3 to day 5, @date_debut is day 3 at 00:00
            // and @date_fin is day 6 at 00:00. A task on day 5 from 14:00 to 16:00 is included,
            // while one ending on day 2 is excluded.
            f_Raz_Result();
            fa_Remplir(ds, "Fill_Liste_Synchro_Agenda",
                "SELECT @id_table AS id_table, t.id_tache AS id_enreg, t.titre, t.description, t.date_planif AS date_debut, t.date_fin_planif AS date_fin,"
                + " t.journee_entiere, t.annule, t.agenda_annule, t.agenda_uid, t.id_user_creation, t.id_origine_creation, t.sync_uid_non_trouve,"
                + " t.sync_titre, t.sync_date_debut, t.sync_date_fin, t.sync_journee_entiere, t.sync_annule, t.date_modif FROM crmd_tache t"
                + " WHERE t.id_user_agenda = @id_user AND t.planifie = 1 AND t.date_planif < @date_fin AND t.date_fin_planif >= @date_debut",
                ds.dtEvenement.TableName,
                ("@id_table", eDataType.Smallint, (short)eSchemaTable.crmd_tache), ("@id_user", eDataType.Smallint, _Id_User),
                ("@date_debut", eDataType.Date, p_date_debut.Date), ("@date_fin", eDataType.Date, p_date_fin.Date.AddDays(1)));
        }
    }
}
