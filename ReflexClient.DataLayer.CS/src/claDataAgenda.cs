/*
 * Updates and reads the agenda-sync columns of one schema table fixed at construction, and of its
 * companion table, whose name is the same with ColSync appended. The constructor finds the schema
 * entry and sets m_merge for AGENDA_MergeClientMod only; that flag adds columns or conditions to
 * some statements. Most methods build SQL by concatenation through SQLvalue_String or
 * SQLvalue_DateTime and pass failures to f_Throw_Error. The two uid lookups instead use
 * f_Catch_Error, return false, and leave a found key in _Result_Id. The methods near the end use
 * the parameterised helpers fa_Executer and fa_Compter, and throw an Exception carrying _ErrorMsg
 * when those return false.
 */
using System;
using CalreVo.Data;
using ReflexClient.Common;
using System.Reflection;

namespace ReflexClient.DataLayer
{
    /// <summary>
    /// Bound to a single schema table: _oSchemaTable and m_merge are both set in the constructor
    /// from p_eSchemaTable.
    /// </summary>
    public class claDataAgenda : claDataAccessUser
    {
        ///<summary>Est-ce que l'enreg est dans la table de syncho d'agenda</summary> 
        private bool m_merge = false;

        /// <summary>
        /// Schema entry returned by p_Base.Schema.Find_Schema; its Nom_Table and Col_Cle go into
        /// the statements built below.
        /// </summary>
        protected claSchemaTable _oSchemaTable;
        public claDataAgenda (byte p_Id_env, claUserInfo p_UserInfo, claDataBaseReflex p_Base, eSchemaTable p_eSchemaTable)
        : base (p_Id_env, p_UserInfo, p_Base)
        {
            _oSchemaTable = p_Base.Schema.Find_Schema (p_eSchemaTable);

            // Only AGENDA_MergeClientMod turns the flag on; any other schema table leaves it
            // false.
            if (p_eSchemaTable == eSchemaTable.AGENDA_MergeClientMod)
                m_merge = true;
            else
                m_merge = false;
        }

        public eSchemaTable Id_SchemaTable { get { return _oSchemaTable.Id_SchemaTable; } }

        // Raz_Config
        public void RAZ_Config_Table ()
        {
            claDataCommand oCommand = _oDataObjectProvider.NewDataCommand();

            f_Raz_Result ();

            // There is no WHERE clause, so CHAMPS_MODIFIES is reset on every row of the table.
            oCommand.CommandText = "UPDATE " + _oSchemaTable.Nom_Table +
                                   " SET CHAMPS_MODIFIES=0";  // 0 est dans l'enum claDataBaseReflex.DIM_CHAMPS_src

            // In merge mode the same statement also resets COLLEC_EST_PC, giving UPDATE <table>
            // SET CHAMPS_MODIFIES=0,COLLEC_EST_PC=3.
            if (m_merge) // dans la table AGENDA_MergeClientMod
                oCommand.CommandText += ",COLLEC_EST_PC=3";
            // 3 est dans l'enum claDataBaseReflex.DIM_COLLEC_est_PC

            if (oCommand.ExecuteNonQuery() == false)
                f_Throw_Error (oCommand.ErrorMsg, oCommand.CommandText, MethodInfo.GetCurrentMethod ().Name, "");
        }

        public void Update_Agenda_Uid (int p_id_enreg, string p_Agenda_Uid, string p_titre, string p_lieu)
        {
            claDataCommand oCommand = _oDataObjectProvider.NewDataCommand();

            f_Raz_Result ();

            // The uid and title are always written; COLLEC_lieu_RDV is added only in merge mode.
            // The WHERE on Col_Cle is appended last so that it follows whatever SET list was
            // built.
            oCommand.CommandText = "UPDATE " + _oSchemaTable.Nom_Table +
                                   " SET COLLEC_Agenda_Uid=" + _oDataObjectProvider.SQLvalue_String (p_Agenda_Uid) +
											             ",COLLEC_titre=" + _oDataObjectProvider.SQLvalue_String (p_titre);
            // lieu
            if (m_merge)
                oCommand.CommandText = oCommand.CommandText + ",COLLEC_lieu_RDV=" + _oDataObjectProvider.SQLvalue_String (p_lieu);
            // complete
            oCommand.CommandText += string.Format (" WHERE {0}={1}", _oSchemaTable.Col_Cle, p_id_enreg);

            // A failure passes the record id as the key to f_Throw_Error.
            if (oCommand.ExecuteNonQuery() == false)
                f_Throw_Error (oCommand.ErrorMsg, oCommand.CommandText, MethodInfo.GetCurrentMethod ().Name, p_id_enreg.ToString ());
        }

        public void Colonnes_Sync_Initialiser (int p_id_enreg)
        {
            claDataCommand oCommand = _oDataObjectProvider.NewDataCommand();

            f_Raz_Result ();

            // The text ends in WHERE, so each following part has to supply a condition. In merge
            // mode this gives "... WHERE COLLEC_r_db2_origine=<_Id_env> AND <Col_Cle>=<id>";
            // otherwise it is just the key condition.
            oCommand.CommandText = "DELETE FROM " + _oSchemaTable.Nom_Table + "ColSync WHERE";

            if (m_merge)
                oCommand.CommandText += string.Format (" COLLEC_r_db2_origine={0} AND", _Id_env);

            oCommand.CommandText += string.Format (" {0}={1}", _oSchemaTable.Col_Cle, p_id_enreg);

            if (oCommand.ExecuteNonQuery() == false)
                f_Throw_Error (oCommand.ErrorMsg, oCommand.CommandText, MethodInfo.GetCurrentMethod ().Name, p_id_enreg.ToString ());
        }

        public void Colonnes_Sync_Basculer_Annule (int p_id_enreg, bool p_valeur)
        {
            claDataCommand oCommand = _oDataObjectProvider.NewDataCommand();

            // The boolean is written as 1 or 0 into the integer column
            // COLLEC_Id_operation_confirm.
            int des = p_valeur == true ? 1 : 0;

            f_Raz_Result ();

            // Unlike Colonnes_Sync_Initialiser, no COLLEC_r_db2_origine condition is added here,
            // even in merge mode; only the key filters the ColSync rows.
            oCommand.CommandText = string.Format ("UPDATE {0}ColSync SET COLLEC_Id_operation_confirm={1} WHERE {2}={3}",
                 _oSchemaTable.Nom_Table, des, _oSchemaTable.Col_Cle, p_id_enreg);

            if (!oCommand.ExecuteNonQuery ())
                f_Throw_Error(oCommand.ErrorMsg, oCommand.CommandText, MethodInfo.GetCurrentMethod().Name, p_id_enreg.ToString());
        }

        public void Colonnes_Sync_Basculer_Uid_non_trouve (int p_id_enreg, bool p_valeur)
        {
            claDataCommand oCommand = _oDataObjectProvider.NewDataCommand();

            int des = p_valeur == true ? 1 : 0;   // !!!!!!!!!!!!!!!!! PAS DE if BOOLEAN sur col entier

            f_Raz_Result ();

            oCommand.CommandText = string.Format ("UPDATE {0}ColSync SET COLLEC_uid_non_trouve={1} WHERE {2}={3}",
                 _oSchemaTable.Nom_Table, des, _oSchemaTable.Col_Cle, p_id_enreg);

            if (oCommand.ExecuteNonQuery () == false)
                f_Throw_Error (oCommand.ErrorMsg, oCommand.CommandText, MethodInfo.GetCurrentMethod ().Name, p_id_enreg.ToString ());
        }

        public void Colonnes_Sync_Raffraichir_Dates (int p_id_enreg, DateTime p_date_debut, DateTime p_date_fin, bool p_journee_entiere)
        {
            claDataCommand oCommand = _oDataObjectProvider.NewDataCommand();

            int des = p_journee_entiere == true ? 1 : 0;   //!!!!!!!!!!!!!!!!! PAS DE if BOOLEAN sur col entier

            f_Raz_Result ();

            // Both dates are rendered by SQLvalue_DateTime and the whole-day flag as a digit. For
            // example, p_journee_entiere true writes COLLEC_r_db2_journee_entiere=1.
            oCommand.CommandText = "UPDATE " + _oSchemaTable.Nom_Table + "ColSync SET COLLEC_r_db2_date_debut_ou_echeance=" +
                                        _oDataObjectProvider.SQLvalue_DateTime (p_date_debut) + ",COLLEC_r_db2_date_fin=" +
                                        _oDataObjectProvider.SQLvalue_DateTime(p_date_fin) + ",COLLEC_r_db2_journee_entiere=" +
                                        string.Format ("{0}", des) +
                                        string.Format (" WHERE {0}={1}", _oSchemaTable.Col_Cle, p_id_enreg);

            if (oCommand.ExecuteNonQuery () == false)
                f_Throw_Error (oCommand.ErrorMsg, oCommand.CommandText, MethodInfo.GetCurrentMethod ().Name, p_id_enreg.ToString ());
        }

        public void Colonnes_Sync_Raffraichir_Titre (int p_id_enreg, string p_titre_ticket)
        {
            claDataCommand oCommand = _oDataObjectProvider.NewDataCommand();

            f_Raz_Result ();

            // The ticket title is quoted by SQLvalue_String and written to the ColSync row with
            // the same key.
            oCommand.CommandText = string.Format ("UPDATE {0}ColSync SET COLLEC_r_db2_titre={1} WHERE {2}={3}",
                                                  _oSchemaTable.Nom_Table, _oDataObjectProvider.SQLvalue_String (p_titre_ticket),
                                                  _oSchemaTable.Col_Cle, p_id_enreg);

            if (oCommand.ExecuteNonQuery () == false)
                f_Throw_Error (oCommand.ErrorMsg, oCommand.CommandText, MethodInfo.GetCurrentMethod ().Name, p_id_enreg.ToString ());
        }

        /// <summary>
        /// Returns false only when the query fails. When no row matches it still returns true,
        /// leaving _Result_Id as f_Raz_Result left it, so the return value only says whether the
        /// query ran.
        /// </summary>
        public bool Get_Evt_By_AgendaUid (string p_agenda_uid)
        {
            claDataCommand oCommand = null;

            f_Raz_Result ();

            oCommand = _oDataObjectProvider.NewDataCommand ();

            // The uid is matched only among records whose origin is this environment (_Id_env).
            oCommand.CommandText = "SELECT " + _oSchemaTable.Col_Cle + " FROM " + _oSchemaTable.Nom_Table +
                                   string.Format (" WHERE COLLEC_r_db2_origine={0} AND COLLEC_Agenda_Uid={1}",
                                   _Id_env, _oDataObjectProvider.SQLvalue_String (p_agenda_uid));

            if (!oCommand.ExecuteScalar ())
            {
                f_Catch_Error (oCommand.ErrorMsg, oCommand.CommandText, MethodInfo.GetCurrentMethod().Name, p_agenda_uid);
                return false;
            }

            if (oCommand.NotFound)
                return true;

            // The (int) cast unboxes the scalar, so the key column has to come back as a 32-bit
            // integer; any other boxed numeric type makes the cast throw InvalidCastException.
            _Result_Id = (int) oCommand.Result;
            return true;
        }

        /// <summary>
        /// Same contract as Get_Evt_By_AgendaUid, except that the organiser uid and the agenda user
        /// id must both match within this environment.
        /// </summary>
        public bool Get_Evt_By_AgendaUidOrga_And_UserAgenda (string p_agenda_uid_orga, short p_id_user_agenda)
        {
            claDataCommand oCommand = null;

            f_Raz_Result ();

            oCommand = _oDataObjectProvider.NewDataCommand ();

            oCommand.CommandText = "SELECT " + _oSchemaTable.Col_Cle + " FROM " + _oSchemaTable.Nom_Table +
                         string.Format (" WHERE COLLEC_r_db2_origine={0} AND COLLEC_Agenda_UidOrga={1}", _Id_env,
                            _oDataObjectProvider.SQLvalue_String (p_agenda_uid_orga)) +
                         string.Format (" AND COLLEC_id_user_agenda={0}", p_id_user_agenda);

            if (!oCommand.ExecuteScalar ())
            {
                f_Catch_Error (oCommand.ErrorMsg, oCommand.CommandText, MethodInfo.GetCurrentMethod ().Name, p_agenda_uid_orga);
                return false;
            }

            if (oCommand.NotFound)
                return true;

            _Result_Id = (int) oCommand.Result;

            return true;
        }


        /// <summary>Détache l'enregistrement de son événement d'agenda (identifiant de synchronisation effacé).</summary>
        public void RAZ_Agenda_Uid (int p_id_enreg)
        {
            f_Raz_Result ();
            // fa_Executer hands the failure to f_Catch_Error and returns false; the method then
            // turns that into an Exception carrying _ErrorMsg, so the caller sees a throw.
            if (!fa_Executer (MethodInfo.GetCurrentMethod ().Name, p_id_enreg.ToString (),
                    string.Format ("UPDATE {0} SET COLLEC_Agenda_Uid=NULL WHERE {1}=@id_enreg", _oSchemaTable.Nom_Table, _oSchemaTable.Col_Cle),
                    ("@id_enreg", eDataType.Integer, p_id_enreg)))
                throw new Exception (_ErrorMsg);
        }

        public void Update_Agenda_Uid_Orga (int p_id_enreg, string p_Agenda_Uid_Orga)
        {
            f_Raz_Result ();
            // A null p_Agenda_Uid_Orga is sent as DBNull by fa_Commande, which writes NULL to
            // COLLEC_Agenda_UidOrga.
            if (!fa_Executer (MethodInfo.GetCurrentMethod ().Name, p_id_enreg.ToString (),
                    string.Format ("UPDATE {0} SET COLLEC_Agenda_UidOrga=@agenda_uid_orga WHERE {1}=@id_enreg", _oSchemaTable.Nom_Table, _oSchemaTable.Col_Cle),
                    ("@agenda_uid_orga", eDataType.String, p_Agenda_Uid_Orga), ("@id_enreg", eDataType.Integer, p_id_enreg)))
                throw new Exception (_ErrorMsg);
        }

        public void Colonnes_Sync_Raffraichir_Lieu (int p_id_enreg, string p_lieu)
        {
            f_Raz_Result ();
            // Writes to the ColSync companion table, filtered on the main table's key column; a
            // null p_lieu writes NULL.
            if (!fa_Executer (MethodInfo.GetCurrentMethod ().Name, p_id_enreg.ToString (),
                    string.Format ("UPDATE {0}ColSync SET COLLEC_r_db2_lieu=@lieu WHERE {1}=@id_enreg", _oSchemaTable.Nom_Table, _oSchemaTable.Col_Cle),
                    ("@lieu", eDataType.String, p_lieu), ("@id_enreg", eDataType.Integer, p_id_enreg)))
                throw new Exception (_ErrorMsg);
        }

        /// <summary>La participation n'est plus dans l'événement de l'agenda : elle est marquée annulée par la synchronisation.</summary>
        public void Colonnes_Sync_Positionner_Particip_Annule (int p_id_rdv_particip)
        {
            f_Raz_Result ();
            // Uses the fixed table crmd_rdv_particip rather than the instance's schema table, and
            // passes the participation id as the error key.
            if (!fa_Executer (MethodInfo.GetCurrentMethod ().Name, p_id_rdv_particip.ToString (),
                    "UPDATE crmd_rdv_particip SET sync_annule=1 WHERE id_rdv_particip=@id_rdv_particip",
                    ("@id_rdv_particip", eDataType.Integer, p_id_rdv_particip)))
                throw new Exception (_ErrorMsg);
        }

        /// <summary>Vrai si l'utilisateur connecté est membre du groupe d'utilisateurs de l'annonce.</summary>
        public bool Existe_Groupe_User_Annonce (int p_id_annonce)
        {
            // Counts the links between the announcement's user group and _Id_User, bound as
            // Smallint. Because of the &&, a failed query returns false, and a count of 2 returns
            // true; _Result_Count is left holding the count.
            return fa_Compter (MethodInfo.GetCurrentMethod ().Name, p_id_annonce.ToString (),
                "SELECT COUNT(*) FROM crmd_annonce a INNER JOIN crmp_groupe_user_det d ON d.id_groupe_user = a.id_groupe_user"
                + " WHERE a.id_annonce = @id_annonce AND d.id_user = @id_user",
                ("@id_annonce", eDataType.Integer, p_id_annonce), ("@id_user", eDataType.Smallint, _Id_User)) && _Result_Count > 0;
        }
    }
}
