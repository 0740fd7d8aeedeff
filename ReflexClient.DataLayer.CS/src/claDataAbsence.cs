/*
 * Provides the data access for absence records: agenda event lists, the list of absences for
 * agenda synchronisation, the detail of one absence, its update, a lookup by title and start date,
 * and a configurable list. Fill_Detail_Absence and Update_Detail_absence share one adapter that
 * the constructor configures once through gp_Configure_Adapter. The list methods create a new fill
 * adapter on each call and build their SQL text inline. The two Construire_SQL methods add a
 * select column and a visibility filter to a claRequeteSQL, and Fill_Liste_Parametrable_Absences
 * applies them before running the query.
 */
using System;
using System.Reflection;
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlTypes;

using ReflexClient;
using ReflexClient.Common;

using CalreVo.Data;


namespace ReflexClient.DataLayer
{
    public partial class claDataAbsence : claDataEntity
    {
        /// <summary>
        /// Shared adapter for the single-absence select and the writes; it is set only in
        /// gp_Configure_Adapter, so the detail and update methods rely on the constructor having
        /// run.
        /// </summary>
        CalreVo.Data.claDataAdapter _oDataAdapter;

        /// <summary>
        /// Sélection des absences comme événements d'agenda ; {0} : table des absences, {1} : module de l'agenda
        /// </summary>
        private const string Liste_Select_Agenda =
            "SELECT a.id_absence AS id_enreg, {0} AS id_table, {1} AS id_module, a.id_absence AS id_event, a.id_user_agenda,"
            + " a.date_debut, a.date_fin, a.journee_entiere, a.complement_public AS titre, a.id_motif_absence FROM crmd_absence a";

        /// <summary>
        /// Fills the agenda events of one user's agenda, either the absences overlapping the date
        /// range or a single absence to refresh; cancelled absences (annule other than 0) are
        /// excluded in both cases.
        /// </summary>
        public void Fill_Liste_Page_agenda(dsAgendaEvt1 ds, short p_id_user_agenda, DateTime p_date_debut, DateTime p_date_fin)
        {
            // Pour les tables 
            // - crmd_absence
			short	v_Table_Absence                     = (short)eSchemaTable.crmd_absence;
            // Passed as the {1} argument of Liste_Select_Agenda, so every returned row carries
            // this constant in id_module.
            byte    v_Table_Periode_Absence             = 4;
            string  v_date_debut_SQL,  v_date_fin_SQL;


            CalreVo.Data.claDataAdapter da = _oDataObjectProvider.NewFillAdapter();

			f_Raz_Result();

            // The dates are turned into SQL literals by the provider and concatenated into the
            // text rather than passed as parameters.
            v_date_debut_SQL    = _oDataObjectProvider.SQLvalue_Date(p_date_debut);
            v_date_fin_SQL      = _oDataObjectProvider.SQLvalue_Date(p_date_fin);

            da.SelectText = String.Format(claDataAbsence.Liste_Select_Agenda, v_Table_Absence, v_Table_Periode_Absence) + " WHERE a.annule=0";
            da.SelectText += String.Format(" AND a.id_user_agenda={0}", p_id_user_agenda);

			// When ListeParam_Id_ToRefresh is positive only that absence is read and the date
			// filter is skipped. Otherwise the range test is an overlap test: an absence from the
			// 10th to the 12th with a range from the 11th to the 20th passes, since 12 >= 11 and
			// 10 <= 20.
			if (ListeParam_Id_ToRefresh > 0) da.SelectText += String.Format(" AND id_absence={0}", ListeParam_Id_ToRefresh);
            else
            {
                // Appliquer les filtres de date
                da.SelectText  += " AND date_fin >= "   + v_date_debut_SQL +
                                    " AND date_debut <= " + v_date_fin_SQL;
            }

            // The results are mapped to the crmd_absence table of the agenda dataset.
            da.AddTableMappings("crmd_absence");

            // A failed fill goes to f_Throw_Error with the error message and the SQL text.
            if (!da.Fill(ds))
                f_Throw_Error(da.ErrorMsg, da.SelectText, MethodBase.GetCurrentMethod().Name, "");
        }


        /// <summary>
        /// Registers on the shared adapter the select by id_absence, the columns written on every
        /// save, the columns written only on insert, and id_absence as the where key. The commands
        /// are then built from these registrations.
        /// </summary>
        private void gp_Configure_Adapter()
        {
            dsAbsence0.crmd_absenceDataTable    tab_Absence = new dsAbsence0.crmd_absenceDataTable();

            _oDataAdapter = _oDataObjectProvider.NewDataAdapter();
            _oDataAdapter.AddTableMappings("crmd_absence");



            //-------------------------------------------------------------
            //          Configure les ordres de selection de données
            //-------------------------------------------------------------
            _oDataAdapter.AddSelectParameter(tab_Absence.id_absenceColumn, false);

            // The select reads the crmv_absence view, while the mapping and the written columns
            // follow crmd_absence.
            _oDataAdapter.SelectText = " SELECT * FROM crmv_absence" +
                    " WHERE id_absence = @id_absence";



            //-------------------------------------------------------------
            //          Configure les ordres de mise à jour
            //-------------------------------------------------------------

            // columns that is updated
            _oDataAdapter.AddWriteParameter(tab_Absence.annuleColumn, false);
            _oDataAdapter.AddWriteParameter(tab_Absence.id_motif_absenceColumn, false);
            _oDataAdapter.AddWriteParameter(tab_Absence.date_debutColumn, false);
            _oDataAdapter.AddWriteParameter(tab_Absence.date_finColumn, false);
            _oDataAdapter.AddWriteParameter(tab_Absence.journee_entiereColumn, false);
            _oDataAdapter.AddWriteParameter(tab_Absence.complement_publicColumn, false);
            _oDataAdapter.AddWriteParameter(tab_Absence.titre_priveColumn, false);
            _oDataAdapter.AddWriteParameter(tab_Absence.agenda_uidColumn, false);
            _oDataAdapter.AddWriteParameter(tab_Absence.agenda_annuleColumn, false);
            _oDataAdapter.AddWriteParameter(tab_Absence.id_user_agendaColumn, false);

            // columns for logging
            _oDataAdapter.AddWriteParameter(tab_Absence.id_user_modifColumn,    false);
            _oDataAdapter.AddWriteParameter(tab_Absence.date_modifColumn,       false);

            _oDataAdapter.AddWriteParameter(tab_Absence.date_consultationColumn, false);


            // The parameters from here to the sync columns are added with AddInsertParameter only,
            // so they are set when a row is created.
            _oDataAdapter.AddInsertParameter(tab_Absence.id_absenceColumn, false);
            _oDataAdapter.AddInsertParameter(tab_Absence.id_envColumn, false);
            _oDataAdapter.AddInsertParameter(tab_Absence.id_user_creationColumn, false);
            _oDataAdapter.AddInsertParameter(tab_Absence.date_creationColumn, false);
            _oDataAdapter.AddInsertParameter(tab_Absence.id_origine_creationColumn, false);

            // table de synchronisation agenda Outlook
            _oDataAdapter.AddInsertParameter(tab_Absence.sync_uid_non_trouveColumn, false);
            _oDataAdapter.AddInsertParameter(tab_Absence.sync_annuleColumn, false);
            _oDataAdapter.AddInsertParameter(tab_Absence.sync_date_debutColumn, false);
            _oDataAdapter.AddInsertParameter(tab_Absence.sync_date_finColumn, false);
            _oDataAdapter.AddInsertParameter(tab_Absence.sync_journee_entiereColumn, false);
            _oDataAdapter.AddInsertParameter(tab_Absence.sync_titreColumn, false);

            // id_absence is the key that identifies the row for the update commands.
            _oDataAdapter.AddWhereParameter(tab_Absence.id_absenceColumn, false);

            // update commands
            _oDataAdapter.BuildWriteCommands();


        }
        /// <summary>
        /// The shared adapter is configured here, once per instance, before any detail fill or
        /// update.
        /// </summary>
        public claDataAbsence(byte p_Id_env, claUserInfo p_UserInfo, claDataBaseReflex p_Base) : base(p_Id_env, p_UserInfo, p_Base, eSchemaTable.crmd_absence)
        {
            gp_Configure_Adapter();
        }



        /// <summary>
        /// Fills dtEvenement with the current user's active absences overlapping the range whose
        /// motif has fermeture &gt; 0 or that have a period awaiting validation, then fills
        /// dtEvtSynchronise with that user's last agenda timestamp.
        /// </summary>
        public void Fill_Liste_Synchro_Agenda(dsAgendaEvt2 ds, DateTime p_date_debut, DateTime p_date_fin)
        {
            CalreVo.Data.claDataAdapter da,da2;
            short v_Table_Absence = (short)eSchemaTable.crmd_absence;
            string v_date_debut_SQL, v_date_fin_SQL;
            // Remplir les événements à synchroniser
            da = _oDataObjectProvider.NewFillAdapter();
            da2 = _oDataObjectProvider.NewFillAdapter();

            f_Raz_Result();

            // Appliquer les filtres de date
            v_date_debut_SQL = _oDataObjectProvider.SQLvalue_Date(p_date_debut);
            // One day is added to the end date, so absences starting on p_date_fin itself still
            // pass the date_debut <= test.
            v_date_fin_SQL = _oDataObjectProvider.SQLvalue_Date(p_date_fin.AddDays(1));

            // Jointure avec périodes d'absence : uniquement absences de type fermé ou à valider
            da.SelectText = string.Format("SELECT a.*, ma.fermeture FROM crmv_absence a", v_Table_Absence)
                + " LEFT OUTER JOIN crmv_motif_absence ma ON a.id_motif_absence=ma.id_motif_absence";
            // The user filter uses _Id_User, not a parameter. The LEFT OUTER JOIN lets an absence
            // with no motif row still qualify through the period subquery.
            da.SelectText += string.Format(" WHERE a.id_user_agenda={0} AND a.annule=0"
                + " AND ( ma.fermeture > 0 OR a.id_absence IN ( SELECT id_absence FROM crmv_periode_absence WHERE demande_validation=1) )", _Id_User)
                + " AND ( date_debut <= " + v_date_fin_SQL +
                " AND date_fin >= " + v_date_debut_SQL + ")";
            da.AddTableMappings(ds.dtEvenement.TableName);

            if (!da.Fill(ds))
                f_Throw_Error(da.ErrorMsg, da.SelectText, MethodBase.GetCurrentMethod().Name, "");

            // Mettre à jour la table historique des synchronisations réalisées sur l'agenda
            da2.SelectText = string.Format("SELECT id_user, gfo_dernier_horodate_agenda, "
                + " '' AS libelle_agenda "
                + " FROM crmv_user WHERE id_user={0}", _Id_User);
            // The second fill reads the user's row, with gfo_dernier_horodate_agenda and a
            // constant libelle_agenda column, into a separate table of the same dataset.
            da2.AddTableMappings(ds.dtEvtSynchronise.TableName);
            if (!da2.Fill(ds))
                f_Throw_Error(da2.ErrorMsg, da2.SelectText, MethodBase.GetCurrentMethod().Name, "");
        }


        /// <summary>
        /// Returns true when the fill succeeds. Otherwise the error goes to f_Catch_Error, and
        /// false is returned if that call returns.
        /// </summary>
        public bool Fill_Detail_Absence(dsAbsence0 ds, int p_id_absence)
        {
            f_Raz_Result();

            // The id is set as the @id_absence parameter of the select registered in
            // gp_Configure_Adapter.
            _oDataAdapter.set_SelectParameters("@id_absence", p_id_absence);

            if (!_oDataAdapter.Fill(ds))
                f_Catch_Error(_oDataAdapter.ErrorMsg, _oDataAdapter.SelectText, MethodBase.GetCurrentMethod().Name, p_id_absence.ToString());
            else
                return true;

            return false;
        }



        /// <summary>
        /// Saves the changes in ds through the commands built in gp_Configure_Adapter and returns
        /// true on success.
        /// </summary>
        public bool Update_Detail_absence(dsAbsence0 ds)
        {
            f_Raz_Result();
            // The error path reads ds.crmd_absence[0], so it needs at least one row in that table.
            if (_oDataAdapter.Update(ds) == false)
                f_Catch_Error(_oDataAdapter.ErrorMsg, _oDataAdapter.UpdateText, MethodBase.GetCurrentMethod().Name + ".update", ds.crmd_absence[0].id_absence.ToString());
            else
                return true;

            return false;
        }

        /// <summary>
        ///     Avant la mise à jour d'une synchro agenda, trouve l'id de l'absence correspondant au titre de l'événement Outlook
        /// </summary>
        /// <param name="p_titre">Titre de l'événement Outlook</param>
        /// <param name="p_date_debut">Date de début de l'événement Outlook</param>
        /// <returns>True si trouvé, false sinon</returns>
        public bool GetId_ByTitre_Date(string p_titre, DateTime p_date_debut)
        {
            // On a match, the id is stored in _Result_Id and true is returned; on no match or
            // error the method returns false.
            bool _find = false;
            CalreVo.Data.claDataReader dr = _oDataObjectProvider.NewDataReader();

            f_Raz_Result();

            dr.CommandText = " SELECT id_absence FROM crmv_absence " +
                    String.Format(" WHERE id_user_agenda={0}", _Id_User) +
                    " AND titre_prive=" + _oDataObjectProvider.SQLvalue_String(p_titre.ToLower()) +
                    " AND date_debut=" + _oDataObjectProvider.SQLvalue_DateTime(p_date_debut);

            if (!dr.ExecuteReader())
                f_Catch_Error(dr.ErrorMsg, dr.CommandText, "GetId_ByTitreDate", p_titre + " " + p_date_debut.ToString());
            else
            {
                if (dr.HasRows)
                {
                    // If several absences match, only the id of the first row read is kept.
                    dr.Read();
                    _Result_Id = dr.GetInt32(0);
                    _find = true;
                }
            }

            // The reader is closed on every path, including after an error.
            dr.Close();

            return _find;
        }


		/// <summary>
		/// Adds a BIT column, named filtre_mes by default, that is 1 for rows whose agenda belongs
		/// to the current user and 0 otherwise.
		/// </summary>
		public void Construire_SQL_Mes_Absences(ref claRequeteSQL p_requete, string p_nom_colonne = "filtre_mes")
        {
            p_requete.AddSelectAlias( String.Format("(SELECT CASE WHEN {0}.id_user_agenda = {1} THEN CAST(1 as BIT) ELSE CAST(0 AS BIT) END)", _oSchemaTable.Alias_Table, _oUserInfo.Id_User), p_nom_colonne, true);
        }



		public void Construire_SQL_Restriction_Mon_Agenda( ref claRequeteSQL p_requete)
        {
            string v_where;
            string v_liste_users = String.Empty;

            // Users with Voir_Tous_les_Agendas get no restriction at all.
            if (!_oUserInfo.Voir_Tous_les_Agendas)
            {
                // Visible agendas are the user's own and those linked to the user through
                // jumd_user_absence.
                v_where = String.Format("({0}.id_user_agenda = {1} OR {2}.id_user_agenda IN ( SELECT id_user_agenda FROM jumd_user_absence WHERE id_user = {3})"
                            , _oSchemaTable.Alias_Table, _oUserInfo.Id_User
                            , _oSchemaTable.Alias_Table, _oUserInfo.Id_User);

                v_liste_users = _oUserInfo.Construire_SQL_Users_Partage_Agenda();
                // Agendas shared with the user are added only when
                // Construire_SQL_Users_Partage_Agenda returns a non-blank list, which avoids an
                // empty IN ().
                if (!String.IsNullOrWhiteSpace(v_liste_users))
                {
                    v_where += " OR " + _oSchemaTable.Alias_Table + ".id_user_agenda IN (" + v_liste_users + ")";
                }

                // Closes the parenthesis opened in the format string, so all OR alternatives form
                // one condition.
                v_where += ")";

                p_requete.AddWhere(v_where);
            }
        }


        /// <summary>
        /// Liste paramétrable : les champs cochés de dt_Champs, avec le filtre, les annulées ou non, les colonnes
        /// récent/nouveau et mes absences, restreinte aux agendas que l'utilisateur peut voir.
        /// </summary>
        public void Fill_Liste_Parametrable_Absences(DataSet ds, eDemandeRequeteSQL p_Demande_Requete)
        {
            // The query is built in order: checked fields from _dt_Champs, common list clauses,
            // recent/new columns, the mes absences column and the agenda restriction. It is then
            // run into ds.
            claRequeteSQL oRequete = new claRequeteSQL();

            f_Raz_Result();
            oRequete.ListeParam_Ajouter_Champs_Simples(_dt_Champs, new dsAbsence0.crmd_absenceDataTable(), new System.Collections.Generic.List<string>(), _oSchemaTable.Alias_Table);
            fa_ListeParam_Construire_SQL_Commun(ref oRequete);
            fa_Construire_SQL_Recent_Nouveau(ref oRequete, _oSchemaTable.Alias_Table);
            Construire_SQL_Mes_Absences(ref oRequete);
            Construire_SQL_Restriction_Mon_Agenda(ref oRequete);
            fa_ListeParam_Lancer_Requete(ds, p_Demande_Requete, oRequete);
        }
    }
}
