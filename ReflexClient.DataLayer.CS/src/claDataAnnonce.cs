/*
 * Reads and writes announcements for agenda display and synchronisation. The constructor builds
 * one detail adapter, whose select, write, insert and where parameters come from the typed
 * crmd_annonce table; Fill_Detail_Annonce and Update_Detail_Annonce reuse it. The two agenda lists
 * go through the parameterised fa_Remplir and the shared group-membership condition, bound to
 * @id_user. The parametrable list passes one claRequeteSQL through the inherited builders and then
 * runs it.
 */
using System;
using System.Collections.Generic;
using System.Data;
using CalreVo.Data;
using ReflexClient.Common;

namespace ReflexClient.DataLayer
{
    // Accès aux annonces (table crmd_annonce) : une annonce paraît dans l'agenda des membres de son groupe d'utilisateurs.
    public class claDataAnnonce : claDataEntity
    {
        private claDataAdapter _oDA_Detail;

        // Annonces des groupes dont l'utilisateur @id_user est membre.
        private const string c_Where_Groupes_User = " a.id_groupe_user IN (SELECT id_groupe_user FROM crmp_groupe_user_det WHERE id_user = @id_user)";

        public claDataAnnonce(byte p_Id_env, claUserInfo p_UserInfo, claDataBaseReflex p_Base)
            : base(p_Id_env, p_UserInfo, p_Base, eSchemaTable.crmd_annonce)
        {
            // Building the adapter here means it exists before any Fill_Detail_Annonce or
            // Update_Detail_Annonce call.
            Construire_SQL_Ligne_Detail();
        }

        private void Construire_SQL_Ligne_Detail()
        {
            dsAnnonce0.crmd_annonceDataTable dt = new dsAnnonce0.crmd_annonceDataTable();
            // These three columns are kept out of the write parameters and added as insert
            // parameters only, so they appear in inserts but not in the write set.
            DataColumn[] l_Insertion = { dt.id_annonceColumn, dt.id_envColumn, dt.id_user_creationColumn };

            _oDA_Detail = _oDataObjectProvider.NewDataAdapter();
            _oDA_Detail.AddTableMappings("crmd_annonce");
            _oDA_Detail.AddSelectParameter(dt.id_annonceColumn, false);
            _oDA_Detail.SelectText = "SELECT * FROM crmd_annonce WHERE id_annonce = @id_annonce";

            foreach (DataColumn col in dt.Columns)
            {
                // Array.IndexOf compares DataColumn references, which works because l_Insertion
                // holds columns of this same dt.
                if (Array.IndexOf(l_Insertion, col) < 0) _oDA_Detail.AddWriteParameter(col, false);
            }
            foreach (DataColumn col in l_Insertion) _oDA_Detail.AddInsertParameter(col, false);
            // id_annonce locates the row for the write commands built on the next line.
            _oDA_Detail.AddWhereParameter(dt.id_annonceColumn, false);
            _oDA_Detail.BuildWriteCommands();
        }

        public bool Fill_Detail_Annonce(dsAnnonce0 ds, int p_id_annonce)
        {
            f_Raz_Result();
            // For example, a value of 42 selects the single row with id_annonce = 42 into the
            // crmd_annonce table of ds.
            _oDA_Detail.set_SelectParameters("@id_annonce", p_id_annonce);
            if (_oDA_Detail.Fill(ds)) return true;
            f_Catch_Error(_oDA_Detail.ErrorMsg, _oDA_Detail.SelectText, "Fill_Detail_Annonce", p_id_annonce.ToString());
            return false;
        }

        public bool Update_Detail_Annonce(dsAnnonce0 ds)
        {
            f_Raz_Result();
            if (_oDA_Detail.Update(ds)) return true;
            // The error key is the first row's id_annonce, or empty when the table is empty or
            // that row is deleted, because reading a field of a deleted row throws.
            f_Catch_Error(_oDA_Detail.ErrorMsg, "", "Update_Detail_Annonce",
                ds.crmd_annonce.Count > 0 && ds.crmd_annonce[0].RowState != DataRowState.Deleted ? ds.crmd_annonce[0].id_annonce.ToString() : "");
            return false;
        }

        /// <summary>Annonces de l'agenda d'un utilisateur sur la période (ou la seule annonce à rafraîchir).</summary>
        public void Fill_Liste_Page_agenda(dsAgendaEvt1 ds, short p_id_user_agenda, DateTime p_date_debut, DateTime p_date_fin)
        {
            // @id_table and @id_user are selected as constant columns, so each row carries the
            // table number and the agenda user. @id_user also feeds the group condition, so the
            // rows are the announcements of p_id_user_agenda's groups.
            var l_Parametres = new List<(string, eDataType, object)>
            {
                ("@id_table", eDataType.Smallint, (short)eSchemaTable.crmd_annonce), ("@id_user", eDataType.Smallint, p_id_user_agenda)
            };
            string l_Sql = "SELECT a.id_annonce AS id_enreg, @id_table AS id_table, a.id_annonce AS id_event, @id_user AS id_user_agenda,"
                + " a.titre, a.date_debut, a.date_fin, a.description FROM crmd_annonce a WHERE a.annule = 0 AND" + c_Where_Groupes_User;

            f_Raz_Result();
            // A positive ListeParam_Id_ToRefresh narrows the list to that one announcement and
            // ignores the dates. Otherwise the overlap test keeps announcements that end on or
            // after the start day and start on or before the end day.
            if (ListeParam_Id_ToRefresh > 0)
            {
                l_Sql += " AND a.id_annonce = @id_annonce";
                l_Parametres.Add(("@id_annonce", eDataType.Integer, ListeParam_Id_ToRefresh));
            }
            else
            {
                l_Sql += " AND a.date_fin >= @date_debut AND a.date_debut <= @date_fin";
                // .Date drops the time of day, so only days are compared.
                l_Parametres.Add(("@date_debut", eDataType.Date, p_date_debut.Date));
                l_Parametres.Add(("@date_fin", eDataType.Date, p_date_fin.Date));
            }
            fa_Remplir(ds, "Fill_Liste_Page_agenda", l_Sql, ds.dtEvenement.TableName, l_Parametres.ToArray());
        }

        /// <summary>Annonces à synchroniser avec l'agenda de l'utilisateur connecté sur la période.</summary>
        public void Fill_Liste_Synchro_Agenda(dsAgendaEvt2 ds, DateTime p_date_debut, DateTime p_date_fin)
        {
            f_Raz_Result();
            // Unlike the page list, this one filters on id_env and keeps cancelled announcements,
            // returning annule. The end bound is the day after p_date_fin with a strict <, so an
            // announcement starting at any time on the last day is kept.
            fa_Remplir(ds, "Fill_Liste_Synchro_Agenda",
                "SELECT @id_table AS id_table, a.id_annonce AS id_enreg, a.titre, a.description, a.date_debut, a.date_fin, a.annule,"
                + " a.agenda_annule, a.agenda_uid, a.id_user_creation, a.sync_uid_non_trouve FROM crmd_annonce a"
                + " WHERE a.id_env = @id_env AND a.date_debut < @date_fin AND a.date_fin >= @date_debut AND" + c_Where_Groupes_User,
                ds.dtEvenement.TableName,
                ("@id_table", eDataType.Smallint, (short)eSchemaTable.crmd_annonce), ("@id_env", eDataType.Tinyint, _Id_env),
                ("@date_debut", eDataType.Date, p_date_debut.Date), ("@date_fin", eDataType.Date, p_date_fin.Date.AddDays(1)),
                ("@id_user", eDataType.Smallint, _Id_User));
        }

        /// <summary>Liste paramétrable : les champs cochés de dt_Champs et les colonnes récent/nouveau, avec le filtre et les annulées ou non.</summary>
        public void Fill_Liste_Parametrable_Annonces(DataSet ds, eDemandeRequeteSQL p_Demande_Requete)
        {
            claRequeteSQL oRequete = new claRequeteSQL();

            f_Raz_Result();
            // The checked fields of _dt_Champs are mapped against the typed announcement table
            // under the schema alias. Each later step adds to the same claRequeteSQL, passed by
            // ref, before fa_ListeParam_Lancer_Requete runs it for p_Demande_Requete.
            oRequete.ListeParam_Ajouter_Champs_Simples(_dt_Champs, new dsAnnonce0.crmd_annonceDataTable(), new List<string>(), _oSchemaTable.Alias_Table);
            fa_ListeParam_Construire_SQL_Commun(ref oRequete);
            fa_Construire_SQL_Recent_Nouveau(ref oRequete, _oSchemaTable.Alias_Table);
            fa_ListeParam_Lancer_Requete(ds, p_Demande_Requete, oRequete);
        }
    }
}
