/*
 * Reads and writes appointments in crmd_rdv and their participants in crmd_rdv_particip for one
 * environment and user. The constructor builds four reusable adapters; the detail methods set the
 * adapter's p0/p1 select parameters, then Fill a typed dsRdv0, and the update methods send that
 * dataset's changes back through the same adapters. The list and sync methods instead build SQL
 * text for each call, from date literals, user ids and the checked criteria fields, and fill other
 * datasets. Failures either go to f_Catch_Error, with the method returning false, or to
 * f_Throw_Error. _nResult and ListeParam_Filtre_Liste_Email are the instance state shared between
 * calls.
 */
using System.Collections.Generic;
using System.Data;
using System;

using ReflexClient.Common;

using CalreVo.Data;

namespace ReflexClient.DataLayer
{
    public partial class claDataRdv : claDataEntity
    {
        /// <summary>
        /// Adapter on crmd_rdv that selects one appointment by id_rdv and also carries the insert,
        /// update and delete commands, so Fill_Detail_Rdv and Update_Detail_rdv work on the same
        /// mapping.
        /// </summary>
        CalreVo.Data.claDataAdapter _oReq_InitRelation;
        /// <summary>
        /// Le datadapter pour les valeurs dans crmd_rdv_particip
        /// </summary>
        CalreVo.Data.claDataAdapter _oReq_InitParticip;
        /// <summary>
        /// Second adapter on crmd_rdv_particip, used only by Fill_Detail_Rdv_particip and
        /// Update_Detail_rdv_particip; unlike _oReq_InitParticip it also writes the reponse column
        /// on update.
        /// </summary>
        CalreVo.Data.claDataAdapter _oSel;
        /// <summary>
        /// Fill-only adapter with no write parameters, used to load every crmd_rdv row of one
        /// meeting in Fill_Liste_Rdv_Par_Uid.
        /// </summary>
        CalreVo.Data.claDataAdapter _oReq_SynchroContact;
        /// <summary>
        /// Empty by default; Fill_Liste_Parametrable_Rdv adds the email join only when this holds
        /// non-whitespace text, so it must be set before that call and reset afterwards to drop the
        /// filter.
        /// </summary>
        private string _strListeParam_Filtre_Liste_Email = "";
        /// <summary>
        /// Set to 1 after a successful Fill and 0 after a failed one, then tested right away; it is
        /// overwritten by each later Fill, so it only reflects the last one.
        /// </summary>
        private int _nResult;



        /// <summary>
        /// Passes eSchemaTable.crmd_rdv to the base so _oSchemaTable and the shared SQL helpers
        /// target the appointment table; _oDataObjectProvider must be usable once the base
        /// constructor returns, because every adapter is built here.
        /// </summary>
        public claDataRdv(byte p_Id_env, claUserInfo p_UserInfo, claDataBaseReflex p_Base)
            : base(p_Id_env, p_UserInfo, p_Base, eSchemaTable.crmd_rdv)
        {
            // The four builders are independent of one another, and each assigns its own field, so
            // the order of these calls does not matter.
            Create_DataAdapters_For_Writing();
            Create_DataAdapters_For_Particip();
            Create_DataAdapters_For_Invitee();
            Create_DataAdapters_For_SynchroContact();
        }

        /// <summary>
        /// Retourner la liste des emails à filtrer (séparée par des points-virgule)
        /// à partir d'une liste de restriction sur la rubrique
        /// </summary>
        public string ListeParam_Filtre_Liste_Email
            {get { return _strListeParam_Filtre_Liste_Email; } 
            set { _strListeParam_Filtre_Liste_Email = value; } }


        // -------------------- WRITING : affectation dataadapters

        /// <summary>
        /// dsRDV the data adapter for data writing instructions (insert, update, delete)..
        /// </summary>
        private void Create_DataAdapters_For_Writing()
        {
            // The typed table is created only to supply its table name and column definitions to
            // the adapter; it is never filled.
            dsRdv0.crmd_rdvDataTable tblReq = new dsRdv0.crmd_rdvDataTable();
            _oReq_InitRelation = _oDataObjectProvider.NewDataAdapter();

            // Mapping on the typed table's name makes Fill put rows into the dataset's crmd_rdv
            // table and makes Update read changes from it.
            _oReq_InitRelation.AddTableMappings(tblReq.TableName);

            // The key column becomes the single select parameter, which callers later set under
            // the name p0.
            _oReq_InitRelation.AddSelectParameter(tblReq.id_rdvColumn, false);
            _oReq_InitRelation.SelectText = "";

            // Columns that can change after creation are registered as write parameters;
            // creation-only values such as the key, environment, creator, creation date, origin
            // and the sync_ fields are added below with AddInsertParameter.
            _oReq_InitRelation.AddWriteParameter(tblReq.annuleColumn, false);
            _oReq_InitRelation.AddWriteParameter(tblReq.confirmeColumn, false);
            _oReq_InitRelation.AddWriteParameter(tblReq.id_fam_rdvColumn, false);
            _oReq_InitRelation.AddWriteParameter(tblReq.id_societeColumn, false);
            _oReq_InitRelation.AddWriteParameter(tblReq.id_opportColumn, false);
            _oReq_InitRelation.AddWriteParameter(tblReq.date_debutColumn, false);
            _oReq_InitRelation.AddWriteParameter(tblReq.date_finColumn, false);
            _oReq_InitRelation.AddWriteParameter(tblReq.journee_entiereColumn, false);
            _oReq_InitRelation.AddWriteParameter(tblReq.timezoneColumn, false);
            _oReq_InitRelation.AddWriteParameter(tblReq.titreColumn, false);
            _oReq_InitRelation.AddWriteParameter(tblReq.lieuColumn, false);
            _oReq_InitRelation.AddWriteParameter(tblReq.descriptionColumn, false);
            _oReq_InitRelation.AddWriteParameter(tblReq.noteColumn, false);
            _oReq_InitRelation.AddWriteParameter(tblReq.agenda_a_synchroniserColumn, false);
            _oReq_InitRelation.AddWriteParameter(tblReq.agenda_uidColumn, false);
            _oReq_InitRelation.AddWriteParameter(tblReq.agenda_uid_orgaColumn, false);
            _oReq_InitRelation.AddWriteParameter(tblReq.agenda_annuleColumn, false);
            _oReq_InitRelation.AddWriteParameter(tblReq.id_user_agendaColumn, false);
            _oReq_InitRelation.AddWriteParameter(tblReq.id_user_organisateurColumn, false);
            _oReq_InitRelation.AddWriteParameter(tblReq.reponseColumn, false);
            _oReq_InitRelation.AddWriteParameter(tblReq.occurrenceColumn, false);
            _oReq_InitRelation.AddWriteParameter(tblReq.date_prevue_occurrenceColumn, false);
            _oReq_InitRelation.AddWriteParameter(tblReq.date_modifColumn, false);
            _oReq_InitRelation.AddWriteParameter(tblReq.id_user_modifColumn, false);
            _oReq_InitRelation.AddWriteParameter(tblReq.date_consultationColumn, false);

            // id_rdv is sent on insert, so a new row needs its key set in the dataset before
            // Update is called.
            _oReq_InitRelation.AddInsertParameter(tblReq.id_rdvColumn, false);
            _oReq_InitRelation.AddInsertParameter(tblReq.id_envColumn, false);
            _oReq_InitRelation.AddInsertParameter(tblReq.id_user_creationColumn, false);
            _oReq_InitRelation.AddInsertParameter(tblReq.date_creationColumn, false);
            _oReq_InitRelation.AddInsertParameter(tblReq.id_origine_creationColumn, false);
            _oReq_InitRelation.AddInsertParameter(tblReq.invitationColumn, false);
            _oReq_InitRelation.AddInsertParameter(tblReq.email_invitationColumn, false);
            _oReq_InitRelation.AddInsertParameter(tblReq.sync_uid_non_trouveColumn, false);
            _oReq_InitRelation.AddInsertParameter(tblReq.sync_annuleColumn, false);
            _oReq_InitRelation.AddInsertParameter(tblReq.sync_date_debutColumn, false);
            _oReq_InitRelation.AddInsertParameter(tblReq.sync_date_finColumn, false);
            _oReq_InitRelation.AddInsertParameter(tblReq.sync_journee_entiereColumn, false);
            _oReq_InitRelation.AddInsertParameter(tblReq.sync_titreColumn, false);
            _oReq_InitRelation.AddInsertParameter(tblReq.sync_lieuColumn, false);

            // Updates and deletes target one row through its id_rdv key.
            _oReq_InitRelation.AddWhereParameter(tblReq.id_rdvColumn, false);

            // Called last, once every select, write, insert and where parameter above has been
            // registered.
            _oReq_InitRelation.BuildWriteCommands();
        }

        /// <summary>
        /// dsAgendaEvt_Particip the data adapter for data writing instructions (insert, update, delete).
        /// </summary>
        /// <summary>
        /// Les rendez-vous d'une même réunion : le rendez-vous et ceux qui portent l'identifiant de l'organisateur
        /// </summary>
        private void Create_DataAdapters_For_SynchroContact()
        {
            dsRdv0.crmd_rdvDataTable tblReq = new dsRdv0.crmd_rdvDataTable();

            // NewFillAdapter is used and no write parameters are added, so this adapter is only
            // ever filled.
            _oReq_SynchroContact = _oDataObjectProvider.NewFillAdapter();
            _oReq_SynchroContact.AddTableMappings(tblReq.TableName);
            // Returns the appointment itself plus every row sharing the organizer uid; with p0 =
            // 10 and p1 set to that meeting's uid, row 10 and every copy carrying the same
            // agenda_uid_orga come back together.
            _oReq_SynchroContact.SelectText = "SELECT * FROM crmd_rdv WHERE id_rdv = @p0 OR agenda_uid_orga = @p1";
            // The parameter names match @p0 and @p1 in the text above; the types are given
            // explicitly because no column objects are passed.
            _oReq_SynchroContact.AddSelectParameter("p0", "id_rdv", eDataType.Integer, false);
            _oReq_SynchroContact.AddSelectParameter("p1", "agenda_uid_orga", eDataType.String, false);
        }

        private void Create_DataAdapters_For_Particip()
        {
            // Participant table, used here for its name and column definitions only.
            dsRdv0.crmd_rdv_participDataTable tblReq = new dsRdv0.crmd_rdv_participDataTable();

            _oReq_InitParticip = _oDataObjectProvider.NewDataAdapter();

            _oReq_InitParticip.AddTableMappings(tblReq.TableName);

            // Selecting by id_rdv, not by the participant key, means one Fill loads every
            // participant of an appointment.
            _oReq_InitParticip.AddSelectParameter(tblReq.id_rdvColumn, false);
            _oReq_InitParticip.SelectText = "";

            #region "Write"
            // On update only the annule flag is written; the other participant columns are sent
            // only when a row is inserted.
            _oReq_InitParticip.AddWriteParameter(tblReq.annuleColumn, false);

            _oReq_InitParticip.AddInsertParameter(tblReq.id_rdv_participColumn, false);
            _oReq_InitParticip.AddInsertParameter(tblReq.id_envColumn, false);
            _oReq_InitParticip.AddInsertParameter(tblReq.id_rdvColumn, false);
            _oReq_InitParticip.AddInsertParameter(tblReq.id_userColumn, false);
            _oReq_InitParticip.AddInsertParameter(tblReq.emailColumn, false);
            _oReq_InitParticip.AddInsertParameter(tblReq.reponseColumn, false);
            _oReq_InitParticip.AddInsertParameter(tblReq.sync_annuleColumn, false);

            // Each participant row is updated or deleted individually through its own
            // id_rdv_particip key.
            _oReq_InitParticip.AddWhereParameter(tblReq.id_rdv_participColumn, false);
           #endregion

            _oReq_InitParticip.BuildWriteCommands();
        }

        /// <summary>
        /// dsAgendaEvt_Particip the data adapter for data writing instructions (insert, update, delete).
        /// </summary>
        private void Create_DataAdapters_For_Invitee()
        {
            // Same table as _oReq_InitParticip, but a separate adapter with its own parameter set.
            dsRdv0.crmd_rdv_participDataTable tblReq = new dsRdv0.crmd_rdv_participDataTable();
            _oSel = _oDataObjectProvider.NewDataAdapter();
            _oSel.AddTableMappings(tblReq.TableName);

            _oSel.AddSelectParameter("id_agenda_uid", "id_agenda_uid", eDataType.Integer, false);
            _oSel.SelectText = "";

            // Both annule and reponse are written on update, so this adapter is the one that
            // records a participant's answer.
            _oSel.AddWriteParameter(tblReq.annuleColumn, false);
            _oSel.AddWriteParameter(tblReq.reponseColumn, false);

            _oSel.AddInsertParameter(tblReq.id_rdv_participColumn, false);
            _oSel.AddInsertParameter(tblReq.id_rdvColumn, false);
            _oSel.AddInsertParameter(tblReq.id_envColumn, false);
            _oSel.AddInsertParameter(tblReq.id_userColumn, false);
            _oSel.AddInsertParameter(tblReq.emailColumn, false);
            _oSel.AddInsertParameter(tblReq.sync_annuleColumn, false);

            // Writes target a single participant through id_rdv_particip.
            _oSel.AddWhereParameter(tblReq.id_rdv_participColumn, false);

            _oSel.BuildWriteCommands();
        }


        // -------------------- pagination


        public void Fill_Liste_Page_agenda(dsAgendaEvt1 ds, short p_id_user_agenda, DateTime p_date_debut, DateTime p_date_fin )
        {
            // A new adapter is created on every call because the SQL text changes with the user,
            // dates and refresh id.
            CalreVo.Data.claDataAdapter oReqAdapter = _oDataObjectProvider.NewFillAdapter();
            short nIdMetaTable;
            byte nTop;
            string strDateMin = "", strDateMax = "";

            f_Raz_Result();
            // The provider turns both dates into SQL literals that are appended straight into the
            // query text.
            strDateMin = _oDataObjectProvider.SQLvalue_Date(p_date_debut);
            strDateMax = _oDataObjectProvider.SQLvalue_Date(p_date_fin);
            nIdMetaTable = (short)eSchemaTable.crmd_rdv;
            // nTop fills the {1} placeholder of the format below, so the query returns at most two
            // distinct rows.
            nTop = 2;

            oReqAdapter.SelectText = string.Format("SELECT DISTINCT TOP {1} ", nIdMetaTable, nTop) + "" + fa_Construire_SQL_Nouveau("") + "";

            // The agenda user id is concatenated as a numeric literal.
            oReqAdapter.SelectText += " WHERE id_user_agenda=" + p_id_user_agenda;
            oReqAdapter.SelectText = oReqAdapter.SelectText + "" + strDateMin + "" + strDateMax;

            // ListeParam_Id_ToRefresh comes from the base class; when positive it narrows the list
            // to that one appointment, while zero or a negative value leaves it unfiltered.
            if (ListeParam_Id_ToRefresh > 0)
            {
                oReqAdapter.SelectText += " AND id_rdv=" + ListeParam_Id_ToRefresh;
            }

            // Results go to a dataset table named RDV, not to the typed crmd_rdv name.
            oReqAdapter.AddTableMappings("RDV");

            // Lancement de la requête
            if (!oReqAdapter.Fill(ds))
            {
                // Unlike the detail methods, a failed Fill here is reported through f_Throw_Error
                // and the method returns nothing.
                f_Throw_Error(oReqAdapter.ErrorMsg, oReqAdapter.SelectText, System.Reflection.MethodBase.GetCurrentMethod().Name, "");
            }
        }

        /// <summary>
        /// Loads the current user's appointments that overlap a date window into three tables of
        /// dsAgendaEvt2: the events, their participants and a short column list of the same events.
        /// </summary>
        public void Fill_Liste_Synchro_Agenda(dsAgendaEvt2 ds, DateTime p_date_debut, DateTime p_date_fin, bool p_occurrence)
        {
            claDataAdapter da1;
            claDataAdapter da2;
            claDataAdapter da3;

            short nIdMetaTable;
            int nOccurrence;
            string strDateDebut, strDateFin, strSqlPrincipal;

            nIdMetaTable = (short)eSchemaTable.crmd_rdv;
            // The bool is written into the SQL as 1 or 0 to match the occurrence column.
            nOccurrence = p_occurrence ? 1 : 0;

            da1 = _oDataObjectProvider.NewFillAdapter();
            da2 = _oDataObjectProvider.NewFillAdapter();
            da3 = _oDataObjectProvider.NewFillAdapter();

            f_Raz_Result();
            strDateDebut = _oDataObjectProvider.SQLvalue_Date(p_date_debut);
            // One day is added to the end date and the test below is date_debut < end, so the
            // whole last day is kept: with p_date_fin at midnight on 10 March the bound is
            // midnight on 11 March, and an appointment starting 10 March 18:00 still matches.
            strDateFin = _oDataObjectProvider.SQLvalue_Date(p_date_fin.AddDays(1));

            // Overlap test, keeping events that start before the window ends and end on or after
            // it starts; an event from 9 to 12 March matches a window of 10 to 10 March. The user
            // is _Id_User from the base, not a parameter.
            strSqlPrincipal = String.Format(" crmd_rdv.id_user_agenda = {0}", _Id_User)
                + String.Format(" and crmd_rdv.occurrence = {0}", nOccurrence)
                + " and crmd_rdv.date_debut < " + strDateFin
                + " and crmd_rdv.date_fin >= " + strDateDebut;

            // ALIMENTATION DES EVENEMENTS
            da1.SelectText = String.Format("SELECT DISTINCT * From crmd_rdv", nIdMetaTable) + " WHERE ";
            // The condition is wrapped in parentheses so later text cannot mix with its AND chain.
            da1.SelectText = da1.SelectText + "( " + strSqlPrincipal + " )";
            da1.AddTableMappings(ds.dtEvenement.TableName);

            if (!da1.Fill(ds))
            {
                f_Throw_Error(da1.ErrorMsg, da1.SelectText, System.Reflection.MethodBase.GetCurrentMethod().Name, "");
            }

            // The join on crmd_rdv reuses the same condition, so the participants loaded are those
            // of the events da1 just loaded.
            da2.SelectText = String.Format("SELECT DISTINCT crmd_rdv_particip.* From crmd_rdv_particip", nIdMetaTable) + " INNER JOIN crmd_rdv ON crmd_rdv.id_rdv = crmd_rdv_particip.id_rdv";
            da2.SelectText = da2.SelectText + " WHERE " + strSqlPrincipal;
            da2.AddTableMappings(ds.dtEvenement_particip.TableName);

            if (!da2.Fill(ds))
            {
                f_Throw_Error(da2.ErrorMsg, da2.SelectText, System.Reflection.MethodBase.GetCurrentMethod().Name, "");
            }

            // Same user, occurrence and window as strSqlPrincipal, but only five columns, mapped
            // to dtEvtSynchronise.
            da3.SelectText = String.Format("SELECT DISTINCT id_rdv, titre, date_debut, date_fin, uid_non_trouve", nIdMetaTable) + " FROM crmd_rdv WHERE "
                + String.Format("id_user_agenda={0}", _Id_User)
                + String.Format(" and crmd_rdv.occurrence = {0}", nOccurrence)
                + " and date_fin >= " + strDateDebut
                + " and date_debut < " + strDateFin;
            da3.AddTableMappings(ds.dtEvtSynchronise.TableName);
            // Each Fill throws on failure, so a failed da1 or da2 stops the later queries.
            if (!da3.Fill(ds))
            {
                f_Throw_Error(da3.ErrorMsg, da3.SelectText, System.Reflection.MethodBase.GetCurrentMethod().Name, "");
            }
        }

        // -------------------- fin de la ligne (synchronisation)


        /// <summary>
        /// Remplir un datatable contenant un rendez-vous
        /// </summary>       
        public bool Fill_Detail_Rdv(dsRdv0 ds, int p_id_rdv)
        {
            // Clears the base result state before the query so an earlier error does not carry
            // over.
            f_Raz_Result();
            // p0 is the id_rdv select parameter registered in Create_DataAdapters_For_Writing.
            _oReq_InitRelation.set_SelectParameters("p0", p_id_rdv);
            
            if (_oReq_InitRelation.Fill(ds))
            { _nResult = 1; } else { _nResult = 0; }
            // Errors are caught, not thrown: the caller gets false and the error goes to
            // f_Catch_Error with the id as context.
            if (_nResult == 0)
            { f_Catch_Error(_oReq_InitRelation.ErrorMsg, _oReq_InitRelation.SelectText, System.Reflection.MethodBase.GetCurrentMethod().Name, p_id_rdv.ToString()); return false; }
            return true;
        }

        /// <summary>
        /// Remplir un datatable contenant un rendez-vous
        /// </summary>       
        public bool Fill_Detail_Rdv_et_Liste_participants(dsRdv0 ds, int p_id_rdv)
        {
            // Loads the appointment and then its participants into one dsRdv0; the first failure
            // returns false, so the dataset may hold the appointment without its participants.
            f_Raz_Result();

            _oReq_InitRelation.set_SelectParameters("p0", p_id_rdv);
            if (_oReq_InitRelation.Fill(ds))
            { _nResult = 1; } else { _nResult = 0; }
            if (_nResult == 0)
            { f_Catch_Error(_oReq_InitRelation.ErrorMsg, _oReq_InitRelation.SelectText, System.Reflection.MethodBase.GetCurrentMethod().Name + ".Fill_Detail_Rdv_et_Liste_participants ", p_id_rdv.ToString()); return false; }

            // Same id_rdv, now as the participant adapter's p0, so every participant of this
            // appointment is loaded.
            _oReq_InitParticip.set_SelectParameters("p0", p_id_rdv);
            if (_oReq_InitParticip.Fill(ds))
            { _nResult = 1; } else { _nResult = 0; }
            if (_nResult == 0)
            { f_Catch_Error(_oReq_InitRelation.ErrorMsg, _oReq_InitRelation.SelectText, System.Reflection.MethodBase.GetCurrentMethod().Name + ".Fill_Detail_Rdv_et_Liste_participants _oReq_InitParticip ", p_id_rdv.ToString()); return false; }

            return true;
        }

        /// <summary>
        /// Loads every row of one meeting and then the participant list of the organizer's row, so
        /// callers get all copies of the meeting plus a single invitee list.
        /// </summary>
        public bool Fill_Liste_Rdv_Par_Uid(dsRdv0 ds, int p_id_rdv, string p_agenda_uid_orga)
        {
            f_Raz_Result();

            // Récupération de la liste des rendez-vous 
            _oReq_SynchroContact.set_SelectParameters("p0", p_id_rdv);
            // The organizer uid is passed as a string parameter, so it is bound by the adapter,
            // not concatenated into the SQL.
            _oReq_SynchroContact.set_SelectParameters("p1", p_agenda_uid_orga);
            if (_oReq_SynchroContact.Fill(ds))
            {
                _nResult = 1;
            }
            else
            {
                _nResult = 0;
            }

            if (_nResult == 0)
            {
                f_Catch_Error(_oReq_SynchroContact.ErrorMsg, _oReq_SynchroContact.SelectText, System.Reflection.MethodBase.GetCurrentMethod().Name, p_id_rdv.ToString()); return false;
            }

            // Récupération du rdv de l'organisateur pour connaître son id_rdv
            if (ds.crmd_rdv.Count > 0)
            {
                // Find_Rdv_Organisateur is a method of the typed table; it is applied to the rows
                // just loaded.
                dsRdv0.crmd_rdvRow oRowRdv_Org = ds.crmd_rdv.Find_Rdv_Organisateur();

                // Récupération des invités pour le rdv de l'organisateur
                if (oRowRdv_Org != null)
                {
                    // Participants are read through the organizer's id_rdv, not p_id_rdv, so an
                    // invitee's copy returns the invitees of the organizer's appointment.
                    _oReq_InitParticip.set_SelectParameters("p0", oRowRdv_Org.id_rdv);
                    if (_oReq_InitParticip.Fill(ds))
                    {
                        _nResult = 1;
                    }
                    else
                    {
                        _nResult = 0;
                    }

                    if (_nResult == 0)
                    {
                        f_Catch_Error(_oReq_InitRelation.ErrorMsg, _oReq_InitRelation.SelectText, System.Reflection.MethodBase.GetCurrentMethod().Name + ".Fill_Liste_Rdv_Par_Uid - recup invités", p_id_rdv.ToString()); return false;
                    }
                }

            }
            // True is also returned when the first query found no rows at all.
            return true;
        }


        /// <summary>
        /// Update les données en base a partir du dataset
        /// </summary>
        public bool Update_Detail_rdv_et_Liste_participants(dsRdv0 ds)
        {
            // Writes appointment changes first and participant changes second, both from the same
            // dataset.
            f_Raz_Result();

            // A failure here returns before any participant change is sent, so the database never
            // receives participant changes without the appointment update.
            if (!_oReq_InitRelation.Update(ds))
            {
                // The error context reads the first crmd_rdv row, so the table is expected to hold
                // at least one row when Update fails.
                f_Catch_Error(_oReq_InitRelation.ErrorMsg, "", System.Reflection.MethodBase.GetCurrentMethod().Name, ds.crmd_rdv[0].id_rdv.ToString());
                return false;
            }

            if (!_oReq_InitParticip.Update(ds))
            {
                // The context here reads the first participant row.
                f_Catch_Error(_oReq_InitParticip.ErrorMsg, "", System.Reflection.MethodBase.GetCurrentMethod().Name, ds.crmd_rdv_particip[0].id_rdv_particip.ToString());
                return false;
            }
           return true;
        }


        /// <summary>
        /// Update les données en base a partir du dataset
        /// </summary>
        public bool Update_Detail_rdv(dsRdv0 ds)
        {
            // Only the crmd_rdv table is written; participant changes in the dataset are left
            // unsent.
            f_Raz_Result();

            if ( !_oReq_InitRelation.Update(ds) )
            {
                f_Catch_Error(_oReq_InitRelation.ErrorMsg, "", System.Reflection.MethodBase.GetCurrentMethod().Name, ds.crmd_rdv[0].id_rdv.ToString());
                return false;
            }

            return true;
        }


        /// <summary>
        /// Retourner le nombre d'enregistrements concernés par une occurrence de groupe
        /// </summary>
        public Tuple<int, int> Count_Rdv_Recurrent_Occurence(List<int> p_liste_id)
        {
            // Returns the ids, not counts: the first item is the listed id with occurrence = 2 and
            // the second the listed id with occurrence = 1.
            claDataCommand oReq = _oDataObjectProvider.NewDataCommand();
            // The ids are joined into the IN list; the list 4, 7, 9 becomes "4, 7, 9".
            string strIdOccurrence = String.Join(", ", p_liste_id);
            int nIdMaster = 0;
            int nIdOccurrence = 0;

            f_Raz_Result();
            oReq.CommandText = "SELECT id_rdv FROM crmd_rdv WHERE id_rdv IN (" + strIdOccurrence + ") AND occurrence = 2";
            if (!oReq.ExecuteScalar())
                {f_Throw_Error(oReq.ErrorMsg, oReq.CommandText, "Pour la requete master ", "");return new Tuple<int,int>(0,0);}
            // ExecuteScalar returns only the first column of the first row, so if several listed
            // ids share the occurrence value only one of them is returned.
            nIdMaster = (int)oReq.Result;

            // The same command object is reused with new text for the second query.
            oReq.CommandText = "SELECT id_rdv FROM crmd_rdv WHERE id_rdv IN (" + strIdOccurrence + ") AND occurrence = 1";
            if (!oReq.ExecuteScalar())
                {f_Throw_Error(oReq.ErrorMsg, oReq.CommandText, "Pour la requete occurrence ", "");return new Tuple<int,int>(0,0);}
            nIdOccurrence = (int)oReq.Result;
            return new Tuple<int, int>(nIdMaster,nIdOccurrence);
        }

        /// <summary>
        /// Looks up the id of the current user's appointment with this exact start date and time
        /// and a case-insensitive title match, since both sides are lowered; the id is stored in
        /// the base field _Result_Id.
        /// </summary>
        public bool GetId_ByTitre_Date(string p_titre, DateTime p_date_debut)
        {
            bool bFind = false;
            claDataReader oReq = _oDataObjectProvider.NewDataReader();
            f_Raz_Result();
            oReq.CommandText = "select id_rdv From crmd_rdv "
                + " where id_user_agenda = " + String.Format("{0}",_Id_User)
                + " and date_debut = " +_oDataObjectProvider.SQLvalue_DateTime( p_date_debut)
                + " and lower(titre) = " +_oDataObjectProvider.SQLvalue_String(p_titre.ToLower());

            // A failed reader returns false, closing the reader first.
            if (!oReq.ExecuteReader())
            {
                f_Catch_Error(oReq.ErrorMsg, oReq.CommandText, "Recherche rdv pour synchro - " , p_titre + ", " + p_date_debut.ToString());
                oReq.Close();
                return bFind;
            }

            // Only the first matching row is read. The method returns true even when no row
            // matched, in which case _Result_Id keeps the value left by f_Raz_Result.
            if (oReq.HasRows)
            {
                oReq.Read();
                _Result_Id = oReq.GetInt32(0);
            }
            bFind = true;
            // The reader is closed on the success path as well as on the error path.
            oReq.Close();
            return bFind;
        }

        /// <summary>
        /// Remplir un datatable contenant un rendez-vous
        /// </summary>       
        public bool Fill_Detail_Rdv_particip(dsRdv0 ds, int p_id_rdv_particip)
        {
            f_Raz_Result();
            // Uses the _oSel adapter, whose write commands later push annule and reponse for this
            // participant.
            _oSel.set_SelectParameters("p0", p_id_rdv_particip);
            if (_oSel.Fill(ds))
            { _nResult = 1; } else { _nResult = 0; }
            if (_nResult == 0)
            { f_Catch_Error(_oReq_InitParticip.ErrorMsg, _oReq_InitParticip.SelectText, System.Reflection.MethodBase.GetCurrentMethod().Name, p_id_rdv_particip.ToString()); return false; }
            return true;
        }

        /// <summary>
        /// Sends participant changes through _oSel, so annule and reponse are written for each
        /// changed row, keyed by id_rdv_particip.
        /// </summary>
        public bool Update_Detail_rdv_particip(dsRdv0 ds)
        {
            f_Raz_Result();

            if (!_oSel.Update(ds))
            {
                f_Catch_Error(_oSel.ErrorMsg, "", System.Reflection.MethodBase.GetCurrentMethod().Name, ds.crmd_rdv_particip[0].id_rdv_particip.ToString());
                return false;
            }
            return true;
        }

        // --------------------

        /// <summary>
        /// Lister les records qui répondent aux conditions sélectionnées dans la popup de critères.
        /// </summary>
        /// <param name="ds">Dataset à remplir</param>
        /// <param name="p_Demande_Requete">Type de requete à lancer</param>
        public void Fill_Liste_Parametrable_Rdv(System.Data.DataSet ds, eDemandeRequeteSQL p_Demande_Requete)
        {
            claRequeteSQL oReq;
            // Filled by ListeParam_Ajouter_Champs_Simples with the tables whose rows the criteria
            // restrict.
            List<string> strTablesFiltrees; // Contiendra le nom des tables dont on veut limiter les résultats, ces tables sont jointes à l'aide de FPK à la table principale.
            short nIdAgendaEvenement;
            // Typed table used only as the column catalog for the simple fields.
            System.Data.DataTable oTable = new dsRdv0.crmd_rdvDataTable();

            oReq = new claRequeteSQL();
            strTablesFiltrees = new List<string>();
            nIdAgendaEvenement = (short)eSchemaTable.crmd_rdv;
            f_Raz_Result();

            oReq.AddJoin("");

            if (_dt_Champs.FieldChecked("id_rdv"))
            {
                oReq.AddJoin("");
            }

            // The email filter is included only when ListeParam_Filtre_Liste_Email holds
            // non-whitespace text.
            if (!String.IsNullOrWhiteSpace(_strListeParam_Filtre_Liste_Email))
            {
                oReq.AddJoin("" + _strListeParam_Filtre_Liste_Email + "");
            }

            // Simple fields of crmd_rdv are added first, then the company fields and the shared
            // list fields.
            oReq.ListeParam_Ajouter_Champs_Simples(_dt_Champs, oTable, strTablesFiltrees, _oSchemaTable.Alias_Table);

            claDataSocieteHelper.Construire_Requete_Champs_Societe(_dt_Champs, ref oReq, _oSchemaTable.Alias_Table);
            fa_ListeParam_Construire_SQL_Commun(ref oReq);

            if (_dt_Champs.FieldChecked("id_titre_rdv"))
            {
                oReq.AddSelectAlias("", "id_titre_rdv", true);
                // The title table is joined on the main table's alias, so the alias from
                // _oSchemaTable must match the one used in the FROM clause.
                oReq.AddJoin(" INNER JOIN crmd_titre_rdv ON crmd_titre_rdv.id_titre_rdv =" + _oSchemaTable.Alias_Table + ".id_titre_rdv");
            }
            if (_dt_Champs.FieldChecked("id_user_agenda"))
            {
                oReq.AddSelectAlias("", "id_user_agenda", true);
            }

            if (_dt_Champs.FieldChecked("id_fam_rdv"))
            {
                oReq.AddSelectAlias("", "id_fam_rdv", true);
            }
            if (_dt_Champs.FieldChecked("statut"))
            {
                oReq.AddSelectAlias("", "statut", true);
            }
            if (_dt_Champs.FieldChecked("id_rdv"))
            {
                oReq.AddSelectAlias("", "id_rdv", true);
            }

            if (_dt_Champs.FieldChecked(""))
            {
                oReq.AddSelect("");
                oReq.AddJoin("");
            }
            if (_dt_Champs.FieldChecked("id_user_creation"))
            {
                oReq.AddSelect("");
                // The joined name is built from the numeric value of eSchemaTable.crmd_rdv.
                oReq.AddJoin("INNER JOIN fmet" + String.Format("{0}", nIdAgendaEvenement));
            }
            if (_dt_Champs.FieldChecked("id_user_modif"))
            {
                oReq.AddSelect("");
                oReq.AddJoin("INNER JOIN fmet" + String.Format("{0}", nIdAgendaEvenement));
            }

            oReq.AddSelect("");

            // The helpers below each add computed columns or conditions to the same request; the
            // agenda restriction is added last, as a WHERE condition.
            fa_Construire_SQL_Recent_Nouveau(ref oReq, _oSchemaTable.Alias_Table);

            Construire_SQL_Mes_Rdv(ref oReq);

            fa_Construire_SQL_Colonne_Mes_Societes(ref oReq, "filtre_mes_societes");

            Construire_SQL_Restriction_Mon_Agenda(ref oReq);

            fa_ListeParam_Lancer_Requete(ds, p_Demande_Requete, oReq);
        }

        /// <summary>
        /// Configurer un select "Simple" à partir des evenements
        /// </summary>
        /// <param name="p_requete"></param>
        ///  
        public void Construire_SQL_Mes_Rdv(ref claRequeteSQL p_requete, string p_nom_colonne = ("filtre_mes"))
        {
            // Adds a 0/1 column that is 1 when the current user appears in crmd_rdv_participant
            // for an appointment whose id_rdv_organisateur is the listed row's id_rdv. The user id
            // is inserted as a quoted literal; the column is named filtre_mes unless the caller
            // passes another name.
            p_requete.AddSelectAlias(
                "CASE WHEN EXISTS (" +
                "SELECT 1 FROM crmd_rdv_participant WHERE id_rdv IN " +
                "(SELECT crmd_rdv.id_rdv FROM crmd_rdv WHERE id_rdv_organisateur = " + _oSchemaTable.Alias_Table + ".id_rdv) " +
                "AND id_user = '" + _oUserInfo.Id_User + "') THEN 1 ELSE 0 END",
                p_nom_colonne, true);

        }

        /// <summary>
        /// Restricts the list to the agendas the user may see: their own, appointments with no
        /// agenda user, and the users returned by Construire_SQL_Users_Partage_Agenda; users with
        /// Voir_Tous_les_Agendas get no condition.
        /// </summary>
        public void Construire_SQL_Restriction_Mon_Agenda(ref claRequeteSQL p_requete)
        {
            // Construction de la requete permettant d'obtenir la liste des users accordés
            string UsersAccordes = null;
            String Exp = String.Empty;

            // Si on a pas la condition de voir tous les agendas
            if (!_oUserInfo.Voir_Tous_les_Agendas)
            {
                // Only the first three format arguments are used. For user 5 and alias r this
                // yields "(r.id_user_agenda = 5 or r.id_user_agenda IS NULL", with the parenthesis
                // left open.
                Exp = String.Format("({0}.id_user_agenda = {1} or {2}.id_user_agenda IS NULL", _oSchemaTable.Alias_Table, _oUserInfo.Id_User, _oSchemaTable.Alias_Table, _oUserInfo.Id_User);

                // construction de la liste
                UsersAccordes = _oUserInfo.Construire_SQL_Users_Partage_Agenda();

                // The shared list is appended after "in", so it must already be a parenthesized
                // SQL list; with (7, 9) the expression gains "or r.id_user_agenda in (7, 9)".
                if (!String.IsNullOrWhiteSpace(UsersAccordes))
                {
                    Exp = Exp + " or " + _oSchemaTable.Alias_Table + ".id_user_agenda in " + UsersAccordes;
                }

                // Closes the parenthesis opened in the format string, so the OR chain stays
                // grouped when AddWhere combines it with other conditions.
                Exp += ")";

                p_requete.AddWhere(Exp);
            }
        }
    }
}
