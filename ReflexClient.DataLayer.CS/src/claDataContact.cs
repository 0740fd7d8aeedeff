/*
 * Reads and writes rows of the crmd_contact table for one environment and one user, using the
 * provider, identifiers, restriction helpers and result fields inherited from claDataEntity. A
 * single update adapter is built in the constructor and serves both the detail read and the detail
 * save. The list reads build a new adapter on each call, from joins and restrictions taken from
 * the user's company and establishment settings. Lookups and counts return a success flag and
 * leave their answer in _Result_Id, Result_Nom_Prenom or _Result_Count, so callers check the flag
 * before reading those values. The parametrable list method builds its SELECT from the fields
 * checked in _dt_Champs, then counts, fills, or only records the query in _LastRequest.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Text;

using CalreVo.Kernel;
using CalreVo.Data;
using ReflexClient;
using ReflexClient.Common;

namespace ReflexClient.DataLayer
{
    public class claDataContact : claDataEntity
    {

        #region 1. General

        /// <summary>
        /// Rebuilt on each call of Fill_Liste_Contacts, so it holds only the last list query. No
        /// other method here reads it.
        /// </summary>
        private claDataAdapter _Adapter_Liste;
        /// <summary>
        /// Created once by the constructor and reused by Fill_Detail_Contact and
        /// Update_Detail_Contact, so the read and the save share the same column mapping and the
        /// same id_contact key.
        /// </summary>
        private claDataAdapter _Adapter_Update;


        /// <summary>
        /// The base receives eSchemaTable.crmd_contact. Init_Adapter_Update runs here so the detail
        /// adapter exists before any fill or update call.
        /// </summary>
        public claDataContact(byte p_Id_env, claUserInfo p_UserInfo, claDataBaseReflex p_Base)
            : base(p_Id_env, p_UserInfo, p_Base, eSchemaTable.crmd_contact)
        {
            Init_Adapter_Update();
        }

        #endregion

        #region 3. Propriétés

        /// <summary>
        /// Defaults to -1. Fill_Liste_Parametrable_Contacts adds an id_contact filter only when
        /// this value is above zero, so 0 or any negative value lists every contact that passes the
        /// other conditions.
        /// </summary>
        private int _Param_Id_Contact = -1;
        public int ListeParam_Id_Contact { get { return _Param_Id_Contact; } set { _Param_Id_Contact = value; } }

        /// <summary>
        /// Set by Get_Contact_Principal, GetNom_ByIdContact and Get_Contact_Principal_Etablis. Each
        /// of them empties it before querying, so a failed or empty lookup never leaves an earlier
        /// name behind.
        /// </summary>
        private string _Result_Nom_Prenom;
        public string Result_Nom_Prenom { get { return _Result_Nom_Prenom; } }

        #endregion




        #region 5. Méthodes: 5.2. Restitution: Liste détaillée

        /// <summary>
        /// Declares which columns the shared adapter reads, writes and keys on. id_contact is the
        /// select parameter and also the WHERE key, most columns go through AddWriteParameter, and
        /// a few are registered only through AddInsertParameter.
        /// </summary>
        private void Init_Adapter_Update()
        {
            // The typed table only supplies column definitions to the parameter calls below. No
            // rows are ever added to it.
            dsContact0.crmd_contactDataTable dt = new dsContact0.crmd_contactDataTable();

            this._Adapter_Update = _oDataObjectProvider.NewDataAdapter();
            this._Adapter_Update.AddTableMappings("");

            _Adapter_Update.SelectText = "";
            _Adapter_Update.AddSelectParameter(dt.id_contactColumn, false);

            _Adapter_Update.AddWriteParameter(dt.id_societeColumn, false);
            _Adapter_Update.AddWriteParameter(dt.id_etablissementColumn, false);
            _Adapter_Update.AddWriteParameter(dt.id_serviceColumn, false);

            _Adapter_Update.AddWriteParameter(dt.annuleColumn, false);
            _Adapter_Update.AddWriteParameter(dt.signataireColumn, false);
            _Adapter_Update.AddWriteParameter(dt.decideurColumn, false);

            _Adapter_Update.AddWriteParameter(dt.principalColumn, false);
            _Adapter_Update.AddWriteParameter(dt.principal_etablisColumn, false);

            _Adapter_Update.AddWriteParameter(dt.id_titreColumn, false);
            _Adapter_Update.AddWriteParameter(dt.id_civiliteColumn, false);
            _Adapter_Update.AddWriteParameter(dt.prenomColumn, false);
            _Adapter_Update.AddWriteParameter(dt.nomColumn, false);
            _Adapter_Update.AddWriteParameter(dt.soundexColumn, false);

            _Adapter_Update.AddWriteParameter(dt.telephone_1Column, false);
            _Adapter_Update.AddWriteParameter(dt.telephone_2Column, false);
            _Adapter_Update.AddWriteParameter(dt.telephone_persoColumn, false);

            _Adapter_Update.AddWriteParameter(dt.faxColumn, false);

            _Adapter_Update.AddWriteParameter(dt.portable_proColumn, false);
            _Adapter_Update.AddWriteParameter(dt.portable_persoColumn, false);

            _Adapter_Update.AddWriteParameter(dt.email_proColumn, false);
            _Adapter_Update.AddWriteParameter(dt.email_persoColumn, false);
            _Adapter_Update.AddWriteParameter(dt.pagerColumn, false);

            _Adapter_Update.AddWriteParameter(dt.date_naissanceColumn, false);
            _Adapter_Update.AddWriteParameter(dt.id_nationaliteColumn, false);

            _Adapter_Update.AddWriteParameter(dt.nom_assistantColumn, false);
            _Adapter_Update.AddWriteParameter(dt.prenom_assistantColumn, false);

            _Adapter_Update.AddWriteParameter(dt.memo_titreColumn, false);

            _Adapter_Update.AddWriteParameter(dt.favoriColumn, false);

            _Adapter_Update.AddWriteParameter(dt.date_consultationColumn, false);

            // These creation-side columns use AddInsertParameter, while their modification
            // counterparts (id_user_modif, date_modif) use AddWriteParameter, so the two groups
            // are registered apart.
            _Adapter_Update.AddInsertParameter(dt.id_envColumn, false);
            _Adapter_Update.AddInsertParameter(dt.id_contactColumn, false);
            _Adapter_Update.AddInsertParameter(dt.id_user_creationColumn, false);
            _Adapter_Update.AddWriteParameter(dt.id_user_modifColumn, false);

            _Adapter_Update.AddInsertParameter(dt.date_creationColumn, false);
            _Adapter_Update.AddWriteParameter(dt.date_modifColumn, false);

            _Adapter_Update.AddWriteParameter(dt.contact_uidColumn, false);
            _Adapter_Update.AddWriteParameter(dt.sync_date_modifColumn, false);

            // id_contact is both the select parameter and the WHERE key, so the read and the write
            // address the same single row.
            _Adapter_Update.AddWhereParameter(dt.id_contactColumn, false);

            // Runs after every select, write, insert and where parameter is registered above, so
            // any new column must be added before this call.
            _Adapter_Update.BuildWriteCommands();
        }



        /// <summary>
        /// Fills ds.crmd_contact with the contacts of the current environment, limited by the
        /// user's company restriction. Unlike the detail methods it returns nothing and reports a
        /// failed fill through f_Throw_Error.
        /// </summary>
        public void Fill_Liste_Contacts(dsContact1 ds)
        {
            string Ici_requete;
            string s_Where;

            f_Raz_Result();

            // A new adapter is created on each call and kept in _Adapter_Liste, so no text or
            // mapping from an earlier call carries over.
            _Adapter_Liste = _oDataObjectProvider.NewDataAdapter();
            _Adapter_Liste.SelectText = "";
            _Adapter_Liste.SelectText += "";
            _Adapter_Liste.SelectText += "";
            _Adapter_Liste.SelectText += "";
            _Adapter_Liste.SelectText += "";
            _Adapter_Liste.SelectText += "";
            _Adapter_Liste.SelectText += "";
            _Adapter_Liste.SelectText += "";
            _Adapter_Liste.SelectText += "";
            _Adapter_Liste.SelectText += "";
            _Adapter_Liste.SelectText += "";

            Ici_requete = "";
            // The join list is built from the company restriction aliases, written into
            // Ici_requete by reference, and then becomes the FROM clause below.
            claDataMeta_VB.Construire_SQL_Liste_Jointures(1, "", _oUserInfo.Restriction_Societe.Liste_TableAliasMeta, ref Ici_requete);

            // The environment id is concatenated into the condition.
            // fa_Construire_SQL_Restriction_Mes_Societes extends it in place, and then
            // SqlTools.addOr adds a further alternative.
            s_Where = "" + _Id_env;
            fa_Construire_SQL_Restriction_Mes_Societes(ref s_Where);
            SqlTools.addOr(ref s_Where, "");

            _Adapter_Liste.SelectText += " FROM " + Ici_requete + " WHERE " + s_Where;
            // The mapping targets the name of ds.crmd_contact, so the rows are loaded into that
            // typed table.
            _Adapter_Liste.AddTableMappings(ds.crmd_contact.TableName);

            if (_Adapter_Liste.Fill(ds) == false)
            {
                f_Throw_Error(_Adapter_Liste.ErrorMsg, _Adapter_Liste.SelectText, "", "");
            }
        }




        /// <summary>
        /// Fills the passed DataSet under the table name table1. It uses the same join list and
        /// company restriction as Fill_Liste_Contacts, through a local adapter that is discarded
        /// after the call.
        /// </summary>
        public void Fill_Liste_CodeLibelle(DataSet ds)
        {
            string condition;
            string Ici_requete;

            claDataAdapter oDataAdapter = _oDataObjectProvider.NewDataAdapter();

            oDataAdapter.SelectText = "";
            oDataAdapter.SelectText += "";

            Ici_requete = "";
            claDataMeta_VB.Construire_SQL_Liste_Jointures(1, "", _oUserInfo.Restriction_Societe.Liste_TableAliasMeta, ref Ici_requete);

            condition = string.Format("", _Id_env);
            fa_Construire_SQL_Restriction_Mes_Societes(ref condition);

            oDataAdapter.SelectText += "" + Ici_requete + "" + condition + "";
            oDataAdapter.AddTableMappings("table1");

            if (oDataAdapter.Fill(ds) == false)
            {
                f_Throw_Error(oDataAdapter.ErrorMsg, oDataAdapter.SelectText, "Requte vide", "");
            }
        }

        /// <summary>
        /// Loads contact p_id_Contact into ds through the shared update adapter. On failure it
        /// calls f_Catch_Error and returns false. The result reflects only the Fill outcome, not
        /// how many rows were loaded.
        /// </summary>
        public bool Fill_Detail_Contact(dsContact0 ds, int p_id_Contact)
        {
            f_Raz_Result();
            
            // The parameter name must match the id_contact column registered as the select
            // parameter in Init_Adapter_Update.
            _Adapter_Update.set_SelectParameters("id_contact", p_id_Contact);
            if (_Adapter_Update.Fill(ds) == false)
            {
                f_Catch_Error(_Adapter_Update.ErrorMsg, _Adapter_Update.SelectText, "crmd_contact", p_id_Contact.ToString());
                return false;
            }

            return true;
        }


        /// <summary>
        /// Saves the changes held in ds through the shared adapter. ds must therefore have the
        /// crmd_contact layout used by Fill_Detail_Contact.
        /// </summary>
        public bool Update_Detail_Contact(dsContact0 ds)
        {
            f_Raz_Result();


            if (_Adapter_Update.Update(ds) == false)
            {
                // The error path reads ds.crmd_contact[0], so ds must hold at least one
                // crmd_contact row, or this line itself throws.
                f_Catch_Error(_Adapter_Update.ErrorMsg, _Adapter_Update.SelectText, "crmd_contact", ds.crmd_contact[0].id_contact.ToString());
                return false;
            }

            return true;

        }

        /// <summary>
        /// Sets one boolean column of a contact and stamps date_modif with the current time and
        /// id_user_modif with the current user. For example, p_column "favori" with p_value true
        /// writes the provider's true literal into favori.
        /// </summary>
        public bool Update_Column_ByIdContact(int p_id_Contact, string p_column, bool p_value)
        {
            claDataCommand oCommand = _oDataObjectProvider.NewDataCommand();
            // The command text is built before the name check below, but it is executed only after
            // that check passes.
            oCommand.CommandText = "UPDATE crmd_contact SET " + p_column + "=" + _oDataObjectProvider.SQLvalue_Boolean(p_value) + ", date_modif=" + _oDataObjectProvider.SQLvalue_DateTime(DateTimeTools.NowInSeconds()) + ", id_user_modif=" + _Id_User + " WHERE id_contact=" + p_id_Contact;
            
            f_Raz_Result();
            // Only a plain identifier passes. "favori" and "_x1" match, while null, "" and
            // "favori=1" return false without reaching the database or calling f_Catch_Error. The
            // null test comes first because Regex.IsMatch throws on a null input.
            if (p_column == null || System.Text.RegularExpressions.Regex.IsMatch(p_column, "^[A-Za-z_][A-Za-z0-9_]*$") == false)
            {
                return false;
            }
            if (oCommand.ExecuteNonQuery() == false)
            {
                f_Catch_Error(oCommand.ErrorMsg, oCommand.CommandText, "crmd_contact", p_id_Contact.ToString());
                return false;
            }

            return true;
        }

        /// <summary>
        /// Stores a contact's synchronisation identifier and stamps the modification date and user.
        /// The uid is formatted through SQLvalue_String, while the int id is concatenated directly.
        /// </summary>
        public bool Update_Contact_UID_Sync(int p_id_Contact, string p_contact_uid)
        {
            claDataCommand oCommand = _oDataObjectProvider.NewDataCommand();
            oCommand.CommandText = "UPDATE crmd_contact SET "
                                       + "contact_uid = " + _oDataObjectProvider.SQLvalue_String(p_contact_uid) + ", "
                                       + "date_modif=" + _oDataObjectProvider.SQLvalue_DateTime(DateTimeTools.NowInSeconds()) + ", "
                                       + "id_user_modif = " + _Id_User + " "
                                       + "WHERE id_contact = " + p_id_Contact;
            f_Raz_Result();
            if (oCommand.ExecuteNonQuery() == false)
            {
                f_Catch_Error(oCommand.ErrorMsg, oCommand.CommandText, "crmd_contact", p_id_Contact.ToString());
                return false;
            }

            return true;
        }
        /// <summary>
        /// Stamps only sync_date_modif with the current time. Unlike Update_Contact_UID_Sync, it
        /// leaves date_modif and id_user_modif unchanged.
        /// </summary>
        public bool Update_Contact_Sync_Date_Modif(int p_id_Contact)
        {
            claDataCommand oCommand = _oDataObjectProvider.NewDataCommand();
            oCommand.CommandText = "UPDATE crmd_contact SET "
                                   + "sync_date_modif=" + _oDataObjectProvider.SQLvalue_DateTime(DateTimeTools.NowInSeconds()) + " "
                                   + "WHERE id_contact = " + p_id_Contact;
            f_Raz_Result();
            if (oCommand.ExecuteNonQuery() == false)
            {
                f_Catch_Error(oCommand.ErrorMsg, oCommand.CommandText, "crmd_contact", p_id_Contact.ToString());
                return false;
            }

            return true;
        }
        /// <summary>
        /// The statement has no WHERE clause, so it clears contact_uid and sync_date_modif on every
        /// crmd_contact row, whatever its id_env. Reset_Contact_UID_Sync clears only the rows that
        /// carry one given uid.
        /// </summary>
        public bool Reset_All_Contacts_UID_Sync()
        {
            claDataCommand oCommand = _oDataObjectProvider.NewDataCommand();
            oCommand.CommandText = "UPDATE crmd_contact SET contact_uid=NULL, sync_date_modif=NULL";
            f_Raz_Result();
            if (oCommand.ExecuteNonQuery() == false)
            {
                // There is no single key to report, so String.Empty takes its place.
                f_Catch_Error(oCommand.ErrorMsg, oCommand.CommandText, "crmd_contact", String.Empty);
                return false;
            }

            return true;
        }


        /// <summary>
        /// Looks up a company's principal contact through crmd_contact_societe. The id goes to
        /// _Result_Id and the name column to Result_Nom_Prenom, or 0 and "" when none exists.
        /// Returns false only when the query fails.
        /// </summary>
        public bool Get_Contact_Principal(int p_id_Societe)
        {
            const string SELECT_CONTACT_PRENOM_NOM = "SELECT crmd_contact.id_contact, crmd_contact.prenom, crmd_contact.nom FROM crmd_contact ";
            const string JOIN_CONTACT_SOCIETE = "JOIN crmd_contact_societe ON crmd_contact.id_contact = crmd_contact_societe.id_contact ";
            const string WHERE_PRINCIPAL_SOCIETE = "WHERE crmd_contact_societe.principal=1 AND crmd_contact_societe.annule=0 AND id_societe=";
            const string ORDER_BY_CONSULTATION = " ORDER BY date_consultation DESC, nom ASC";

            bool isOk = false;

            claDataReader oDataReader = null;


            f_Raz_Result();

            _Result_Nom_Prenom = "";

            oDataReader = _oDataObjectProvider.NewDataReader();
            // The company id is appended after the unqualified id_societe=, followed by the ORDER
            // BY. For example, id 12 gives "...annule=0 AND id_societe=12 ORDER BY
            // date_consultation DESC, nom ASC".
            oDataReader.CommandText = SELECT_CONTACT_PRENOM_NOM + JOIN_CONTACT_SOCIETE + WHERE_PRINCIPAL_SOCIETE + p_id_Societe + ORDER_BY_CONSULTATION;

            // A failed query leaves isOk false. Both other branches set it to true, so false
            // always means an error, never an absent contact.
            if (oDataReader.ExecuteReader() == false)
            {
                f_Catch_Error(oDataReader.ErrorMsg, oDataReader.CommandText, "dsSociete0.crmd_contact", p_id_Societe.ToString());
            }
            else if (oDataReader.HasRows != false)
            {
                // Only the first row is read, which the ORDER BY makes the most recently consulted
                // principal contact, with ties broken by name.
                oDataReader.Read();

                _Result_Id = oDataReader.GetInt32(0);

                // Column 1 of this SELECT is prenom, so that is the value stored here. nom, in
                // column 2, is not read.
                _Result_Nom_Prenom = oDataReader.GetString(1);

                isOk = true;
            }
            else
            {
                _Result_Id = 0;

                _Result_Nom_Prenom = "";

                isOk = true;
            }

            // Close is reached on every branch, including after an execution error.
            oDataReader.Close();

            return isOk;

        }


        /// <summary>
        /// Returns the ids of a company's active principal contacts, taken from
        /// crmd_contact_etablissement with principal=1. The list is empty both when nothing matches
        /// and when the query fails, so the result alone cannot tell the two apart.
        /// </summary>
        public List<int> Get_List_Contact_Principal(int p_id_Societe)
        {
            const string SELECT_ID_CONTACT = "SELECT crmd_contact.id_contact FROM crmd_contact ";
            const string JOIN_CONTACT_ETABLISSEMENT = "JOIN crmd_contact_etablissement ON crmd_contact.id_contact = crmd_contact_etablissement.id_contact ";
            const string WHERE_PRINCIPAL_SOCIETE = "WHERE crmd_contact_etablissement.principal=1 AND crmd_contact_etablissement.annule=0 AND crmd_contact_etablissement.id_societe=";
            const string ORDER_BY_CONSULTATION = " ORDER BY date_consultation DESC, nom ASC";

            claDataReader oDataReader = null;
            int item;

            List<int> list = new List<int>();

            f_Raz_Result();

            oDataReader = _oDataObjectProvider.NewDataReader();
            oDataReader.CommandText = SELECT_ID_CONTACT + JOIN_CONTACT_ETABLISSEMENT + WHERE_PRINCIPAL_SOCIETE + p_id_Societe + ORDER_BY_CONSULTATION;

            if (oDataReader.ExecuteReader() == false)
            {
                f_Catch_Error(oDataReader.ErrorMsg, oDataReader.CommandText, "dsSociete0.crmd_contact", p_id_Societe.ToString());
            }
            else if (oDataReader.HasRows)
            {
                // Rows are added in query order, so the first id is the most recently consulted
                // contact.
                while (oDataReader.Read())
                {
                    item = oDataReader.GetInt32(0);
                    list.Add(item);
                }
            }

            oDataReader.Close();


            return list;
        }

        /// <summary>
        /// Works like Get_List_Contact_Principal, but is keyed on one establishment and on
        /// principal_etablis=1 instead of a company and principal=1.
        /// </summary>
        public List<int> Get_List_Contact_Principal_Etablis(int p_id_Etablissement)
        {
            const string SELECT_ID_CONTACT = "SELECT crmd_contact.id_contact FROM crmd_contact ";
            const string JOIN_CONTACT_ETABLISSEMENT = "JOIN crmd_contact_etablissement ON crmd_contact.id_contact = crmd_contact_etablissement.id_contact ";
            const string WHERE_PRINCIPAL_ETABLISSEMENT = "WHERE crmd_contact_etablissement.principal_etablis=1 AND crmd_contact_etablissement.annule=0 AND crmd_contact_etablissement.id_etablissement=";
            const string ORDER_BY_CONSULTATION = " ORDER BY date_consultation DESC, nom ASC";

            claDataReader oDataReader = null;
            int item;

            List<int> list = new List<int>();

            f_Raz_Result();

            oDataReader = _oDataObjectProvider.NewDataReader();
            oDataReader.CommandText = SELECT_ID_CONTACT + JOIN_CONTACT_ETABLISSEMENT + WHERE_PRINCIPAL_ETABLISSEMENT + p_id_Etablissement + ORDER_BY_CONSULTATION;

            if (oDataReader.ExecuteReader() == false)
            {
                f_Catch_Error(oDataReader.ErrorMsg, oDataReader.CommandText, "dsSociete0.crmd_contact", p_id_Etablissement.ToString());
            }
            else if (oDataReader.HasRows)
            {
                while (oDataReader.Read())
                {
                    item = oDataReader.GetInt32(0);
                    list.Add(item);
                }
            }

            oDataReader.Close();


            return list;
        }

        /// <summary>
        /// Puts prenom and nom, joined by one space, into Result_Nom_Prenom. When the contact is
        /// missing it still returns true and leaves the name empty. It returns false only when the
        /// query fails.
        /// </summary>
        public bool GetNom_ByIdContact(int p_id_Contact)
        {
            claDataCommand oCommand = null;

            f_Raz_Result();

            oCommand = _oDataObjectProvider.NewDataCommand();
            // The joining happens in SQL: prenom Anne and nom Roy give "Anne Roy".
            oCommand.CommandText = "SELECT prenom+' '+nom FROM crmd_contact WHERE id_contact = " + p_id_Contact;
            _Result_Nom_Prenom = "";
            if (oCommand.ExecuteScalar() == false)
            {
                f_Catch_Error(oCommand.ErrorMsg, oCommand.CommandText, "dsSociete0.crmd_contact", p_id_Contact.ToString());
                return false;
            }

            if (oCommand.NotFound == false)
            {
                _Result_Nom_Prenom = (String)oCommand.Result;
            }


            return true;
        }

        /// <summary>
        /// Finds the newest active contact of the current environment whose nom equals p_Nom
        /// regardless of case, and puts its id in _Result_Id, or 0 when none matches. p_Nom must
        /// not be null, because ToUpper is called on it.
        /// </summary>
        public bool GetId_ByNom(string p_Nom)
        {
            claDataCommand oCommand = null;

            f_Raz_Result();
            _Result_Id = 0;

            oCommand = _oDataObjectProvider.NewDataCommand();
            // Both sides are upper-cased, so "roy" matches a stored "Roy". When several contacts
            // share the name, TOP 1 with ORDER BY date_modif DESC picks the most recently modified
            // one.
            oCommand.CommandText = "SELECT TOP 1 id_contact FROM crmd_contact WHERE UPPER(nom) = "+_oDataObjectProvider.SQLvalue_String(p_Nom.ToUpper())+" and id_env ="+_Id_env+" and annule = 0 order by date_modif desc";
            if (oCommand.ExecuteScalar() == false)
            {
                f_Catch_Error(oCommand.ErrorMsg, oCommand.CommandText, "dsSociete0.crmd_contact", p_Nom);
                return false;
            }

            if (oCommand.NotFound == false)
            {
                _Result_Id = (int)oCommand.Result;
            }


            return true;
        }


        /// <summary>
        /// Counts a company's active contacts into _Result_Count. Returns false only when the query
        /// fails.
        /// </summary>
        public bool Count_ByIdSociete(int p_id_Societe)
        {
            claDataCommand oCommand = null;

            f_Raz_Result();

            oCommand = _oDataObjectProvider.NewDataCommand();
            // GROUP BY on the one requested id returns one row or none. With no active contact no
            // row comes back, and the assignment below falls back to 0 through NotFound.
            oCommand.CommandText = 
                            "SELECT COUNT(id_societe) "
                            + "FROM crmd_contact "
                            + "WHERE id_societe="+ p_id_Societe
                            + " and crmd_contact.annule=0" +
                            " group by id_societe";

            if (oCommand.ExecuteScalar() == false)
            {
                f_Catch_Error(oCommand.ErrorMsg, oCommand.CommandText, "crmd_contact", p_id_Societe.ToString());
                return false;
            }


            // For example, three active contacts give 3; a company with none gives 0.
            _Result_Count = oCommand.NotFound ? 0 : (int)oCommand.Result;

            return true;
        }


        /// <summary>
        /// Appends to both column strings, with strPrefixe in front, every column of oTable0 that
        /// is checked in _dt_Champs and not yet in oListe, and records each name in oListe. The
        /// contact table is passed first and the company table second, so a name present in both is
        /// added only from the contact table.
        /// </summary>
        private void Construire_SQL_Ajouter_Colonne_Demandee_if_Checked(ref DataTable oTable0, ref List<string> oListe, ref string strToAppend, ref string strToAppendCount, string strPrefixe)
        {
            string s_Colonne = "";

            f_Raz_Result();

            foreach (DataColumn cm in oTable0.Columns)
            {
                // The oListe test skips any column already added, whether by an earlier call or
                // earlier in this loop.
                if (_dt_Champs.FieldChecked(cm.ColumnName) && oListe.Contains(cm.ColumnName) == false)
                {
                    s_Colonne = strPrefixe + "" + cm.ColumnName;
                    strToAppend = strToAppend + s_Colonne + "";
                    strToAppendCount = strToAppendCount + s_Colonne + "";

                    oListe.Add(cm.ColumnName);
                }
            }
        }




        /// <summary>
        /// Builds a contact query from the fields checked in _dt_Champs. s_Champ holds the outer
        /// column list, s_SELECT_interne a parallel list, s_Table_Join the FROM part, and
        /// s_Table_Join_Option the joins added only when a user-defined join is needed. CountResult
        /// sets _Result_Count, FillDataSetFirst and ContactSearcher fill ds under table1, and any
        /// other kind only records _LastRequest.
        /// </summary>
        public void Fill_Liste_Parametrable_Contacts(DataSet ds, eDemandeRequeteSQL p_Demande_Requete)
        {
            claDataAdapter oDataAdapter = null;

            claDataCommand oCommand = null;

            // These typed tables only supply column lists to
            // Construire_SQL_Ajouter_Colonne_Demandee_if_Checked. They hold no rows.
            DataTable dt_cont = new dsContact0.crmd_contactDataTable();
            DataTable dt_soci = new dsSociete0.crmd_societeDataTable();

            string s_Champ_Courant = "";
            string s_Champ = "";
            string s_Table_Join = "";
            string s_Table_Join_Option = "";
            string s_Where = "";
            List<string> champs_demandes = new List<string>();

            string[] t_champs_exotiques_masking_tres_limit_preselect = new string[] { "enveloppeOrderBy_numero", "enveloppeOrderBy_date", "enveloppeOrderBy_datemiseenvoiavance" };

            // Fourteen field names, t1 to t14, each tested on its own in the loop below.
            string[] liste_user_define_2 = new string[] { "t1", "t2", "t3", "t4", "t5", "t6", "t7", "t8", "t9", "t10", "t11", "t12", "t13", "t14" };


            // Set by any checked field among the three special names, t1 to t14, or the blocks
            // that extend s_Table_Join_Option, and also by an establishment restriction. When
            // true, the optional joins are appended to the FROM part.
            bool has_jointure_definie_par_user = false;
            string s_SELECT_interne = "";

            f_Raz_Result();

            // The contact table goes first, so for a column name it shares with the company table,
            // the contact column is the one kept.
            Construire_SQL_Ajouter_Colonne_Demandee_if_Checked(ref dt_cont, ref champs_demandes, ref s_Champ, ref s_SELECT_interne, "");

            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ_Courant = "";
                s_Champ = s_Champ + s_Champ_Courant + "";
                s_SELECT_interne = s_SELECT_interne + s_Champ_Courant + "";
            }

            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ_Courant = "";
                s_Champ += s_Champ_Courant;
                s_SELECT_interne += s_Champ_Courant;
                s_Table_Join += "";
            }
            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ_Courant = "";
                s_Champ += s_Champ_Courant;
                s_SELECT_interne += s_Champ_Courant;
                s_Table_Join += "";
            }
            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ_Courant = "";
                s_Champ += s_Champ_Courant;
                s_SELECT_interne += s_Champ_Courant;
                s_Table_Join += "";
            }
            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ_Courant = "";
                s_Champ += s_Champ_Courant;
                s_SELECT_interne += s_Champ_Courant;
                s_Table_Join += "";
            }
            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ += "";
                s_Table_Join += "";
            }
            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ += "";
                s_Table_Join += "";
            }

            s_Table_Join += "";

            Construire_SQL_Ajouter_Colonne_Demandee_if_Checked(ref dt_soci, ref champs_demandes, ref s_Champ, ref s_SELECT_interne, "");

            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ_Courant = "";
                s_Champ += s_Champ_Courant;
                s_SELECT_interne += s_Champ_Courant;
                s_Table_Join += "";
            }
            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ_Courant = "";
                s_Champ += s_Champ_Courant;
                s_SELECT_interne += s_Champ_Courant;
                s_Table_Join += "";
            }
            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ_Courant = "";
                s_Champ += s_Champ_Courant;
                s_SELECT_interne += s_Champ_Courant;
                s_Table_Join += "";
            }
            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ_Courant = "";
                s_Champ += s_Champ_Courant;
                s_SELECT_interne += s_Champ_Courant;
                s_Table_Join += "";
            }
            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ_Courant = "";
                s_Champ += s_Champ_Courant;
                s_SELECT_interne += s_Champ_Courant;
                s_Table_Join += "";
            }
            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ_Courant = "";
                s_Champ += s_Champ_Courant;
                s_SELECT_interne += s_Champ_Courant;
                s_Table_Join += "";
            }
            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ_Courant = "";
                s_Champ += s_Champ_Courant;
                s_SELECT_interne += s_Champ_Courant;
                s_Table_Join += "";
            }
            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ_Courant = "";
                s_Champ += s_Champ_Courant;
                s_SELECT_interne += s_Champ_Courant;
                s_Table_Join += "";
            }
            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ += "";
                s_SELECT_interne += "";
                s_Table_Join += "";
            }
            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ += "";
                s_SELECT_interne += "";
                s_Table_Join += "";
            }
            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ_Courant = "";
                s_Champ += s_Champ_Courant;
                s_SELECT_interne += s_Champ_Courant;
                s_Table_Join += "";
            }
            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ += "";
                s_SELECT_interne += "";
                s_Table_Join += "";
            }
            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ += "";
                s_SELECT_interne += "";
                s_Table_Join += "";
            }
            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ_Courant = "";
                s_Champ += s_Champ_Courant;
                s_SELECT_interne += s_Champ_Courant;
                s_Table_Join += "";
            }
            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ_Courant = "";
                s_Champ += s_Champ_Courant;
                s_SELECT_interne += s_Champ_Courant;
                s_Table_Join += "";
            }
            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ_Courant = "";
                s_Champ += s_Champ_Courant;
                s_SELECT_interne += s_Champ_Courant;
                s_Table_Join += "";
            }
            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ_Courant = "";
                s_Champ += s_Champ_Courant;
                s_SELECT_interne += s_Champ_Courant;
                s_Table_Join += "";
            }
            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ_Courant = "";
                s_Champ += s_Champ_Courant;
                s_SELECT_interne += s_Champ_Courant;
            }
            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ_Courant = "";
                s_Champ += s_Champ_Courant;
                s_SELECT_interne += s_Champ_Courant;
            }

            // Each checked name among the three is added to both column lists and marks a
            // user-defined join as required.
            for (int i = 0; i < t_champs_exotiques_masking_tres_limit_preselect.Length; i++)
            {
                if (_dt_Champs.FieldChecked(t_champs_exotiques_masking_tres_limit_preselect[i]))
                {
                    s_Champ_Courant = "" + t_champs_exotiques_masking_tres_limit_preselect[i] + "";
                    s_Champ += s_Champ_Courant;
                    s_SELECT_interne += s_Champ_Courant;
                    has_jointure_definie_par_user = true;
                }
            }

            // Each checked name from t1 to t14 adds its column to both lists. s_Champ also
            // receives the name a second time, while s_SELECT_interne does not.
            for (int i = 0; i < liste_user_define_2.Length; i++)
            {
                if (_dt_Champs.FieldChecked(liste_user_define_2[i] + ""))
                {
                    s_Champ_Courant = "" + liste_user_define_2[i];
                    s_Champ = s_Champ + s_Champ_Courant + "" + liste_user_define_2[i] + "";
                    s_SELECT_interne = s_SELECT_interne + s_Champ_Courant + "";
                    has_jointure_definie_par_user = true;
                }
            }

            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ_Courant = "";
                s_Champ += s_Champ_Courant;
                s_SELECT_interne += s_Champ_Courant;
                s_Table_Join_Option += "";
                has_jointure_definie_par_user = true;
            }
            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ_Courant = "";
                s_Champ = s_Champ + s_Champ_Courant + "";
                s_SELECT_interne = s_SELECT_interne + s_Champ_Courant + "";
                s_Table_Join_Option += "";
                has_jointure_definie_par_user = true;
            }
            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ_Courant = "";
                s_Champ = s_Champ + s_Champ_Courant + "";
                s_SELECT_interne = s_SELECT_interne + s_Champ_Courant + "";
                s_Table_Join_Option += "";
                has_jointure_definie_par_user = true;
            }
            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ_Courant = "";
                s_Champ = s_Champ + s_Champ_Courant + "";
                s_SELECT_interne = s_SELECT_interne + s_Champ_Courant + "";
                s_Table_Join_Option += "";
                has_jointure_definie_par_user = true;
            }
            if (_dt_Champs.FieldChecked(""))
            {
                s_Champ_Courant = "";
                s_Champ = s_Champ + s_Champ_Courant + "";
                s_SELECT_interne = s_SELECT_interne + s_Champ_Courant + "";
                s_Table_Join_Option += "";
                has_jointure_definie_par_user = true;
            }

            // An establishment restriction with an Id above zero also forces the optional joins,
            // even when none of the fields above is checked.
            if (_oUserInfo.Restriction_Etablis.Id > 0) has_jointure_definie_par_user = true;

            if (has_jointure_definie_par_user)
            {
                s_Table_Join += "";
                s_Table_Join += s_Table_Join_Option;
            }


            List<string> liste_TableAliasMeta_soci2;


            // ToList makes a separate list, so Merge_Liste_TableAliasMeta adds the establishment
            // aliases to this copy and not to the list object held by Restriction_Societe.
            liste_TableAliasMeta_soci2 = _oUserInfo.Restriction_Societe.Liste_TableAliasMeta.ToList();            
            _oUserInfo.Restriction_Etablis.Merge_Liste_TableAliasMeta(ref liste_TableAliasMeta_soci2);
            List<string> liste_new_jointures_deja_passees_en_revue = new List<string>();	

            // Two passes run, 2 then 1. The first starts from an empty list of already reviewed
            // joins, and the second uses the merged company and establishment aliases. Both extend
            // the column lists and s_Table_Join by reference, so this order sets the order of
            // joins in the final FROM part.
            claDataMeta_VB.Construire_SQL_Liste_Parametrable(ref _dt_Champs, ref s_Champ,
                                                      ref s_SELECT_interne,
                                                      ref s_Table_Join,
                                                      2,
                                                        "",     liste_new_jointures_deja_passees_en_revue);

            claDataMeta_VB.Construire_SQL_Liste_Parametrable(ref _dt_Champs, ref s_Champ,
                                                      ref s_SELECT_interne,
                                                      ref s_Table_Join,
                                                      1,
                                                        "",     liste_TableAliasMeta_soci2);


            // ContactSearcher requests skip the columns added by fa_Construire_SQL_Recent_Nouveau
            // and fa_Construire_SQL_Colonne_Mes_Societes. Every other kind gets them.
            if (p_Demande_Requete != eDemandeRequeteSQL.ContactSearcher)
            {
                s_Champ += "";
                s_SELECT_interne += "";
                fa_Construire_SQL_Recent_Nouveau(ref s_Champ, ref s_SELECT_interne, "");
                fa_Construire_SQL_Colonne_Mes_Societes(ref s_Champ, ref s_SELECT_interne, "");
            }

            // Any caller-supplied select text in _ListeParam_Select goes after every generated
            // column, and only into the outer list.
            s_Champ = s_Champ + _ListeParam_Select;

            s_Where = "" + _Id_env;
            // Cancelled contacts are excluded unless _ListeParam_InclureAnnules is true.
            if (_ListeParam_InclureAnnules == false) s_Where += "AND crmd_contact.annule=0 ";

            fa_Construire_SQL_Restriction_Mes_Societes(ref s_Where);

            fa_Construire_SQL_Restriction_Mes_Etablissements(ref s_Where, true);

            // Only a positive id narrows the query, so the default -1 keeps the full list.
            if (_Param_Id_Contact > 0)
            {
                s_Where = s_Where + "AND crmd_contact.id_contact=" + _Param_Id_Contact;
            }

            SqlTools.addAnd(ref s_Where, _ListeParam_Filtre);

            // Trailing spaces and commas left by the appends are trimmed so each list ends on a
            // column: "nom, prenom, " becomes "nom, prenom".
            s_Champ = s_Champ.TrimEnd(' ', ',');
            s_SELECT_interne = s_SELECT_interne.TrimEnd(' ', ',');

            f_Raz_Result();

            // A count request reuses the same joins and WHERE but ignores the column lists. It
            // stores the scalar in _Result_Count and returns before any adapter is created.
            if (p_Demande_Requete == eDemandeRequeteSQL.CountResult)
            {
                oCommand = _oDataObjectProvider.NewDataCommand();
                oCommand.CommandText = "SELECT COUNT(crmd_contact.id_contact) FROM ";
                oCommand.CommandText += s_Table_Join;
                oCommand.CommandText = oCommand.CommandText + " WHERE " + s_Where;
                _LastRequest = oCommand.CommandText;

                if (oCommand.ExecuteScalar() == false)
                {
                    // The failing query text is copied to the Windows clipboard before the error
                    // is reported. Clipboard.SetDataObject requires an STA thread, so this path
                    // must run on one.
                    System.Windows.Forms.Clipboard.SetDataObject(_LastRequest, true);

                    f_Throw_Error(oCommand.ErrorMsg, oCommand.CommandText, "", "");
                }
                _Result_Count = (int)oCommand.Result;

                return;
            }

            oDataAdapter = _oDataObjectProvider.NewDataAdapter();
            // The statement is SELECT outer list FROM joins WHERE conditions. s_SELECT_interne
            // does not appear directly in this text.
            oDataAdapter.SelectText = "SELECT " + s_Champ + " FROM ";
            oDataAdapter.SelectText += s_Table_Join;
            oDataAdapter.SelectText = oDataAdapter.SelectText + " WHERE " + s_Where;

            oDataAdapter.AddTableMappings("table1");

            // _LastRequest is recorded for every request kind, even when no fill follows.
            _LastRequest = oDataAdapter.SelectText;

            // Only these two kinds fill ds. Any other kind stops after recording the query.
            if ((p_Demande_Requete == eDemandeRequeteSQL.FillDataSetFirst) || (p_Demande_Requete == eDemandeRequeteSQL.ContactSearcher))
            {
                if (oDataAdapter.Fill(ds) == false)
                {
                    System.Windows.Forms.Clipboard.SetDataObject(_LastRequest, true);

                    f_Throw_Error(oDataAdapter.ErrorMsg, oDataAdapter.SelectText, "crmd_contact", "");
                }
            }
        }

        #endregion


        /// <summary>Nombre de contacts actifs d'un établissement (Result_Count).</summary>
        public bool Count_ByIdEtablissement(int p_id_Etablissement)
        {
            // The id is bound as the integer parameter @id_etablissement rather than concatenated
            // into the text. Only rows with annule = 0 are counted.
            return fa_Compter("Count_ByIdEtablissement", p_id_Etablissement.ToString(),
                "SELECT COUNT(*) FROM crmd_contact WHERE id_etablissement = @id_etablissement AND annule = 0",
                ("@id_etablissement", eDataType.Integer, p_id_Etablissement));
        }

        /// <summary>Le contact principal d'un établissement (Result_Id et Result_Nom_Prenom ; 0 et "" s'il n'y en a pas).</summary>
        public bool Get_Contact_Principal_Etablis(int p_id_Etablissement)
        {
            f_Raz_Result();
            _Result_Id = 0;
            _Result_Nom_Prenom = "";
            // Here nom comes first and a missing prenom becomes an empty string. For example, nom
            // Roy with no prenom yields "Roy ", which the Trim below reduces to "Roy".
            claDataReader oReader = fa_Lecteur("SELECT TOP 1 crmd_contact.id_contact, crmd_contact.nom + ' ' + ISNULL(crmd_contact.prenom, '') FROM crmd_contact"
                + " JOIN crmd_contact_etablissement ON crmd_contact.id_contact = crmd_contact_etablissement.id_contact"
                + " WHERE crmd_contact_etablissement.principal_etablis = 1 AND crmd_contact_etablissement.annule = 0"
                + " AND crmd_contact_etablissement.id_etablissement = @id_etablissement ORDER BY date_consultation DESC, nom ASC",
                ("@id_etablissement", eDataType.Integer, p_id_Etablissement));
            if (!oReader.ExecuteReader())
            {
                f_Catch_Error(oReader.ErrorMsg, oReader.CommandText, "Get_Contact_Principal_Etablis", p_id_Etablissement.ToString());
                return false;
            }
            // When no row matches, Read returns false, the 0 and "" set above stay, and the method
            // still returns true.
            if (oReader.Read())
            {
                _Result_Id = oReader.GetInt32(0);
                // The IsDBNull test covers a null nom, which makes the whole concatenated value
                // null under SQL Server's + operator.
                _Result_Nom_Prenom = oReader.IsDBNull(1) ? "" : oReader.GetString(1).Trim();
            }
            oReader.Close();
            return true;
        }

        /// <summary>Détache de la source de synchronisation le contact qui porte cet identifiant de synchronisation.</summary>
        public bool Reset_Contact_UID_Sync(string p_contact_uid)
        {
            f_Raz_Result();
            // A null or empty uid means there is nothing to reset, so it returns true without
            // running a query.
            if (string.IsNullOrEmpty(p_contact_uid)) return true;
            // Every row carrying this uid is cleared, not just the first, and rows in any
            // environment match because id_env is not tested.
            return fa_Executer("Reset_Contact_UID_Sync", p_contact_uid,
                "UPDATE crmd_contact SET contact_uid = NULL, sync_date_modif = NULL WHERE contact_uid = @contact_uid",
                ("@contact_uid", eDataType.String, p_contact_uid));
        }
    }
}
