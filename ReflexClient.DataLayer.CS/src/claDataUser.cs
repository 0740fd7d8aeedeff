/*
 * Reads and saves users, their sharing rows, user groups with their member links, and several user
 * and group lists, all through the _oDataObjectProvider inherited from claDataAccess4. The
 * reusable adapters are built lazily, in two sets: f_da_User_Init builds the user and user-share
 * adapters for Fill_Detail_User and Update_Detail_User, and f_da_Subinitialize_Groupe_User builds
 * the group and group-detail adapters for Fill_Detail_Groupe_User and Update_Detail_Groupe_User.
 * The list methods create a new adapter on each call. Each public method calls f_Raz_Result before
 * it queries. Lookups such as GetId_ByLogin put their answer in _Result_Id instead of returning
 * it, and the bool methods report failures through f_Catch_Error and return false.
 */
using System;
using System.Data;
using CalreVo.Data;
using CalreVo.Kernel;
using ReflexClient.Common;

namespace ReflexClient.DataLayer
{
    public partial class claDataUser : claDataAccess4
    {
        /// <summary>
        /// Only passes 0 and the database object to the base class. No adapter is built here, so
        /// every adapter field stays null until a Fill or Update method initializes it.
        /// </summary>
        public claDataUser(claDataBase p_Base)
            : base(0, p_Base) { }

        #region Méthodes privées Fill Update
        // Fonctions privées

        /// <summary>
        /// Initialise les DataAdapter sur les tables contenant le détail des autorisations d'un groupe utilisateur
        /// </summary>
        private void f_da_Subinitialize_Groupe_User()
        {
            #region DataTable
            // These typed tables are created only so that their column objects can describe the
            // adapter parameters. They are never filled or kept after this method returns.
            dsGroupeUser0.crmp_groupe_user_detDataTable crmp_Groupe_User_Det
                = new dsGroupeUser0.crmp_groupe_user_detDataTable();
            dsGroupeUser0.crmp_groupe_userDataTable crmp_Groupe_User
                = new dsGroupeUser0.crmp_groupe_userDataTable();
            #endregion DataTable
            #region _da _crmp_groupe_user

            #region _da _crmp_groupe_user.SelectCommand

            // Builds the adapter for the group header table. Its table mapping and select text are
            // the values c.ng returns for these arguments.
            _daCRMP_GROUPE_USER = _oDataObjectProvider.NewDataAdapter();
            _daCRMP_GROUPE_USER.AddTableMappings(c.ng("", 63038));
            _daCRMP_GROUPE_USER.SelectText
                = c.ng("SELECT * FROM crmp_groupe_user", 58943);

            // id_groupe_user is the select parameter that Fill_Detail_Groupe_User sets before each
            // Fill.
            _daCRMP_GROUPE_USER.AddSelectParameter(
                crmp_Groupe_User.id_groupe_userColumn, false);

            #endregion _da _crmp_groupe_user.SelectCommand

            #region _da _crmp_groupe_user.InsertCommand

            // Commande Insert
            _daCRMP_GROUPE_USER.AddInsertParameter(
                crmp_Groupe_User.id_groupe_userColumn, false);
            // An insert sends only the key and id_env. annule and lib_groupe_user are registered
            // as write parameters, and id_groupe_user as the where key that updates use to find
            // the row.
            _daCRMP_GROUPE_USER.AddInsertParameter(
                crmp_Groupe_User.id_envColumn, false);

            #endregion _da _crmp_groupe_user.InsertCommand

            #region _da _crmp_groupe_user.UpdateCommand

            // Commande Update
            _daCRMP_GROUPE_USER.AddWriteParameter(
                crmp_Groupe_User.annuleColumn, false);
            _daCRMP_GROUPE_USER.AddWriteParameter(
                crmp_Groupe_User.lib_groupe_userColumn, false);
            _daCRMP_GROUPE_USER.AddWhereParameter(
                crmp_Groupe_User.id_groupe_userColumn, false);

            #endregion _da _crmp_groupe_user.UpdateCommand

            #region _da _crmp_groupe_user.BuildCommands

            // Runs only after every insert, write and where parameter has been registered, so the
            // commands it builds cover all of them.
            _daCRMP_GROUPE_USER.BuildWriteCommands();
            #endregion _da _crmp_groupe_user.BuildCommands

            #endregion _da _crmp_groupe_user
            #region _da crmp_groupe_user_det

            #region _da_crmp_groupe_user_det.SelectCommand

            // Builds the adapter for the group detail rows. It is filtered on the same
            // id_groupe_user, so one group id fills both the header and its detail rows.
            _daCRMP_GROUPE_USER_LIEN = _oDataObjectProvider.NewDataAdapter();
            _daCRMP_GROUPE_USER_LIEN.AddTableMappings(c.ng("", 62413));
            _daCRMP_GROUPE_USER_LIEN.SelectText
                = c.ng("SELECT crmp_groupe_user_det.* FROM crmp_groupe_user_det", 60894);

            _daCRMP_GROUPE_USER_LIEN.AddSelectParameter(
                crmp_Groupe_User_Det.id_groupe_userColumn, false);

            #endregion _da_crmp_groupe_user_det.SelectCommand

            #region _da_crmp_groupe_user_det.InsertCommand

            // Commande Insert
            _daCRMP_GROUPE_USER_LIEN.AddInsertParameter(
                crmp_Groupe_User_Det.id_groupe_user_detColumn, false);
            // Each detail row ties one id_user to one id_groupe_user under its own
            // id_groupe_user_det key.
            _daCRMP_GROUPE_USER_LIEN.AddInsertParameter(
                crmp_Groupe_User_Det.id_groupe_userColumn, false);
            // No write parameters are registered for the detail table. The only column updates can
            // locate by is id_groupe_user_det, added just below.
            _daCRMP_GROUPE_USER_LIEN.AddInsertParameter(
                crmp_Groupe_User_Det.id_userColumn, false);

            #endregion _da_crmp_groupe_user_det.InsertCommand

            #region _da_crmp_groupe_user_det.UpdateCommand

            // Commande Update
            _daCRMP_GROUPE_USER_LIEN.AddWhereParameter(
                crmp_Groupe_User_Det.id_groupe_user_detColumn, false);

            #endregion _da_crmp_groupe_user_det.UpdateCommand

            #region _da_crmp_groupe_user_det.BuildCommands

            // Write commands for the detail rows are built after the where parameter, following
            // the same order as the header adapter.
            _daCRMP_GROUPE_USER_LIEN.BuildWriteCommands();

            #endregion _da_crmp_groupe_user_det.BuildCommands

            #region _da_crmp_groupe_user_det.DeleteCommand
            // Only the detail adapter gets a delete command, keyed on id_groupe_user_det.
            // Update_Detail_Groupe_User can therefore apply deleted member rows, while the header
            // adapter has no delete command.
            _daCRMP_GROUPE_USER_LIEN.BuildDeleteCommand();
            #endregion _da_crmp_groupe_user_det.DeleteCommand

            #endregion _da_crmp_groupe_user_det
        }

        /// <summary>
        /// Initialise le DataAdapter du détail d'un utilisateur (table crmp_user)
        /// </summary>
        private void f_da_User_Init()
        {
            // Builds the single-user adapter. The name from c.ng("", 61775) appears after "@" in
            // the select text, in AddSelectParameter and later in set_SelectParameters. All three
            // uses must stay the same value.
            _daUser = _oDataObjectProvider.NewDataAdapter();
            _daUser.AddTableMappings("crmp_user");
            _daUser.SelectText = "SELECT * FROM crmp_user WHERE id_user = @" + c.ng("", 61775);
            // id_user is declared as Smallint, while callers pass an int to set_SelectParameters.
            _daUser.AddSelectParameter(c.ng("", 61775), "id_user", eDataType.Smallint, false);

            // Inserts take id_user and id_env from the row. No key is generated here, so the
            // caller must fill id_user before saving a new user.
            _daUser.AddInsertParameter("id_user", eDataType.Smallint, false);
            _daUser.AddInsertParameter("id_env", eDataType.Tinyint, false);
            // The text columns are written on both insert and update, alongside the integer,
            // boolean and date columns that follow.
            foreach (string colonne in new[] { "login", "nom", "prenom", "email", "telephone", "password", "roles", "roles_confidentiel", "roles_cube" })
                _daUser.AddWriteParameter(colonne, eDataType.String, false);
            // These four columns are written as Integer values.
            foreach (string colonne in new[] { "id_commercial", "id_profil", "id_rest_etablis", "id_rest_societe" })
                _daUser.AddWriteParameter(colonne, eDataType.Integer, false);
            _daUser.AddWriteParameter("actif", eDataType.Boolean, false);
            // Both date columns are written. Update_Detail_User stamps date_modif itself, while
            // date_maj_password is taken from the row as it stands.
            _daUser.AddWriteParameter("date_maj_password", eDataType.Date, false);
            _daUser.AddWriteParameter("date_modif", eDataType.Date, false);
            // Updates find the user row by id_user alone.
            _daUser.AddWhereParameter("id_user", eDataType.Smallint, false);
            // Builds the write commands once all user parameters are in place. The share adapter
            // below is created in this same method, so any code that checks _daUser for null also
            // covers _daUser_GROUPE_LIEN.
            _daUser.BuildWriteCommands();

            // Partages de l'utilisateur (crmp_user_part) : lus et enregistrés avec lui, une ligne ajoutée ou supprimée à la fois.
            _daUser_GROUPE_LIEN = _oDataObjectProvider.NewDataAdapter();
            // The share rows go into their own crmp_user_part table in the same DataSet as the
            // user.
            _daUser_GROUPE_LIEN.AddTableMappings("crmp_user_part");
            // Uses the same parameter name as the user select, so Fill_Detail_User sets both
            // adapters with one name and one id.
            _daUser_GROUPE_LIEN.SelectText = "SELECT * FROM crmp_user_part WHERE id_user = @" + c.ng("", 61775);
            _daUser_GROUPE_LIEN.AddSelectParameter(c.ng("", 61775), "id_user", eDataType.Smallint, false);
            // Each of the four columns becomes both an insert parameter and a where parameter. No
            // write parameters are added, so a share row is only ever inserted or deleted, matched
            // on all four values.
            foreach (var colonne in new (string Nom, eDataType Type)[] { ("id_user", eDataType.Smallint), ("id_module", eDataType.Tinyint), ("id_table", eDataType.Smallint), ("id_enreg", eDataType.Integer) })
            {
                _daUser_GROUPE_LIEN.AddInsertParameter(colonne.Nom, colonne.Type, false);
                // The "@w_" prefix gives the where parameters names separate from the insert
                // parameters for the same column.
                _daUser_GROUPE_LIEN.AddWhereParameter("@w_" + colonne.Nom, colonne.Nom, colonne.Type, true);
            }
            _daUser_GROUPE_LIEN.BuildWriteCommands();
            // The delete command uses the four-column where clause. Removing a share row from the
            // DataSet therefore deletes the exactly matching database row.
            _daUser_GROUPE_LIEN.BuildDeleteCommand();
        }
        #endregion Méthodes privées Fill Update
        #region Methodes Publiques : Public Functions

        #region Fill User
        /// <summary>
        /// Récupérer le détail du User (Fill)
        /// </summary>
        /// <param name="ds">Le DataSet dsUser où on va récupérer l'information (Typed pour le moment, à implémenter en non typed)</param>
        /// <param name="p_id_user">Le Numéro du User</param>
        /// <returns>True si le Fill a réussi, False sinon</returns>

        public bool Fill_Detail_User(dsUser0 ds, int p_id_user)
        {
            // Clears the previous result state before the two reads.
            f_Raz_Result();

            // One null check builds both user adapters, because f_da_User_Init creates them
            // together.
            if (_daUser is null)
            {
                f_da_User_Init();
            }

            // The caller's id is bound under the same name used when the adapter was built.
            _daUser.set_SelectParameters(c.ng("", 61775), p_id_user);
            // The user row is read first. If this read fails, the error is recorded with the id
            // and the share rows are not read.
            if (!_daUser.Fill(ds))
            {
                f_Catch_Error(_daUser.ErrorMsg,
                                     _daUser.SelectText,
                                     c.ng("", 60007),
                                      p_id_user.ToString()
                                     );
                return false;
            }

            // The share rows for the same user are added to the same DataSet after the user row.
            _daUser_GROUPE_LIEN.set_SelectParameters(c.ng("", 61775), p_id_user);
            if (!_daUser_GROUPE_LIEN.Fill(ds))
            {
                f_Catch_Error(_daUser_GROUPE_LIEN.ErrorMsg,
                                     _daUser_GROUPE_LIEN.SelectText,
                                     c.ng("", 57941),
                                      p_id_user.ToString()
                                     );
                return false;
            }


            // Returns true even when no user has that id. In that case ds.crmp_user simply gets no
            // row.
            return true;
        }

        ///<summary>
        /// Recupérer le detail du USER à partir du login
        ///</summary>
        public bool Fill_Detail_User_ByLogin(dsUser0 ds, string p_login)
        {
            f_Raz_Result();
            // Empties the DataSet first, so that ds.crmp_user[0] below can only be a row from this
            // lookup.
            ds.Clear();

            // A null, blank or whitespace login, or one equal to the value from c.ng("", 61866),
            // returns true without any query and leaves ds empty. Callers must check the row count
            // rather than the return value.
            if ((!(string.IsNullOrWhiteSpace(p_login))) && (p_login != c.ng("", 61866)))
            {

                // The eTablePartage.User enum value, converted to a byte, is used as the env
                // filter in the third query.
                byte v_idEnv = Convert.ToByte(eTablePartage.User);


                // premier appel sur la table
                claDataAdapter v_daUser1 = _oDataObjectProvider.NewFillAdapter();
                // The first query reads only id_user into the table mapped here. The login is
                // turned into a quoted literal by SQLvalue_String and matched against
                // UPPER(login).
                v_daUser1.AddTableMappings(c.ng("", 60807));
                v_daUser1.SelectText = c.ng("SELECT crmp_user.id_user FROM crmp_user WHERE UPPER(crmp_user.login) = ", 62398) + _oDataObjectProvider.SQLvalue_String(p_login);
                // A failed read is recorded with the login as its key, and the method stops before
                // any rights are read.
                if (!v_daUser1.Fill(ds))
                {
                    f_Catch_Error(v_daUser1.ErrorMsg, v_daUser1.SelectText
                                    , c.ng("", 58314), p_login);
                    return false;
                    // déclenchement d'erreur bloquant
                }

                // on a trouvé un USER
                if (ds.crmp_user.Count > 0)
                {
                    dsUser0.crmp_userRow v_RowUser;
                    // Only the first matching user is used when several logins compare equal.
                    v_RowUser = ds.crmp_user[0];

                    // Each query gets a new fill adapter, so every SELECT fills its own mapped
                    // table in the same DataSet.
                    v_daUser1 = _oDataObjectProvider.NewFillAdapter();
                    v_daUser1.AddTableMappings(c.ng("", 57755));
                    // Loads the rights row of this user with id_env 0. The numeric id is appended
                    // directly to the text.
                    v_daUser1.SelectText = c.ng("SELECT right.id_user AS id_user, right.id_droit AS id_droit FROM crmp_rights right WHERE id_env = 0 AND id_user = ", 62129)
                                                + v_RowUser.id_user;
                    if (!v_daUser1.Fill(ds))
                    {
                        f_Catch_Error(v_daUser1.ErrorMsg, v_daUser1.SelectText
                                        , c.ng("", 60661), p_login);
                        return false;
                        // déclenchement d'erreur bloquant
                    }

                    // The third query is built from several c.ng pieces around the user id and
                    // v_idEnv.
                    v_daUser1 = _oDataObjectProvider.NewFillAdapter();
                    v_daUser1.AddTableMappings(c.ng("", 59111));
                    v_daUser1.SelectText = c.ng("", 58064);
                    v_daUser1.SelectText += c.ng("", 58916);
                    v_daUser1.SelectText += c.ng("", 58976) + v_RowUser.id_user +
                                            c.ng("", 61500) + v_idEnv.ToString();
                    v_daUser1.SelectText += c.ng("", 62984);
                    if (!v_daUser1.Fill(ds))
                    {
                        f_Catch_Error(v_daUser1.ErrorMsg, v_daUser1.SelectText
                                        , c.ng("", 62771), p_login);
                        return false;
                        // déclenchement d'erreur bloquant
                    }
                }
                // Returns true both when the user and its rights were loaded and when no login
                // matched. Only the row count in ds.crmp_user tells the two cases apart.
                return true;
            }
            else
            {
                return true;
            }
        }

        /// <summary>
        /// Mise à jour des tables User (Update)
        /// </summary>
        /// <param name="ds"><dataset sur lequel on va récupérer l'ensemble des données</param>
        /// <returns>true si update fonctionne, false sinon</returns>
        public bool Update_Detail_User(dsUser0 ds)
        {
            f_Raz_Result();

            // Mise à jour de Date_Modif
            var rowUser = ds.crmp_user[0];
            // date_modif is stamped on the first crmp_user row before saving, so the update writes
            // it. ds must hold at least one user row, or indexing it throws.
            var v_Now   = DateTimeTools.NowInSeconds();
            rowUser.date_modif = v_Now;

            // Builds both user adapters when needed, so an update can run without a previous Fill
            // on this instance.
            if (_daUser is null)

            {
                f_da_User_Init();
            }
            // The user row is saved before its shares. If this save fails, the error is recorded
            // with the user id and the share rows are not written.
            if (!_daUser.Update(ds))
            {
                f_Catch_Error(_daUser.ErrorMsg,
                               "",
                               c.ng("", 57418),
                               ds.crmp_user[0].id_user.ToString()
                              );
                return false;
            }

            // Applies inserted and deleted share rows through the adapter built together with
            // _daUser.
            if (!_daUser_GROUPE_LIEN.Update(ds))
            {
                f_Catch_Error(_daUser_GROUPE_LIEN.ErrorMsg,
                              "",
                              c.ng("", 60852),
                              ds.crmp_user[0].id_user.ToString()
                             );
                // Returns false when the share save fails, even though the user row has already
                // been saved by that point.
                return false;
            }

            return true;
        }
        #endregion Fill User

        #region ChangePassword

        /// <summary>
        /// Change le mot de passe d'un USER spécifié
        /// </summary>
        /// <param name="p_Id_User"> Id du User</param>
        /// <param name="p_Password">Changer pour le password spécifié</param>
        public bool Update_Password(int p_Id_User, string p_Password)
        {
            f_Raz_Result();

            string _strNow;
            claDataCommand v_cmd = _oDataObjectProvider.NewDataCommand();

            // One timestamp literal is computed and used twice in the statement, so both date
            // values it sets are identical.
            _strNow = _oDataObjectProvider.SQLvalue_DateTime(DateTimeTools.NowInSeconds());

            // The password goes through SQLvalue_String as a quoted literal. The user id is
            // appended as a plain number.
            v_cmd.CommandText = c.ng("UPDATE crmp_user SET mdp = ", 59443) + _oDataObjectProvider.SQLvalue_String(p_Password) +
                                c.ng("", 58025) + _strNow + c.ng("", 59386) + _strNow +
                                c.ng("", 61542) + p_Id_User.ToString();
            // On failure the full command text and the user id are recorded and false is returned.
            if (!v_cmd.ExecuteNonQuery())
            {
                f_Catch_Error(v_cmd.ErrorMsg, v_cmd.CommandText,
                              c.ng("", 60199), p_Id_User.ToString());
                return false;
            }
            return true;
        }

        #endregion ChangePassword


        #region Désactiver User

        /// <param name="p_id_user">Le Numéro du user à désactiver</param>
        public bool Desactiver_User(int p_id_user)
        {
            // Disables a user by updating its row, not deleting it.
            claDataCommand v_cmdDesactiverUser = _oDataObjectProvider.NewDataCommand();

            string v_Now = _oDataObjectProvider.SQLvalue_DateTime(DateTimeTools.NowInSeconds());

            f_Raz_Result();

            // annule receives the current timestamp literal rather than a flag value.
            v_cmdDesactiverUser.CommandText = c.ng("UPDATE crmp_user SET annule = ", 58221) + v_Now +
                                              c.ng("", 60517) + p_id_user.ToString();
            // Returns false with the command text recorded if the update fails.
            if (!v_cmdDesactiverUser.ExecuteNonQuery())
            {
                f_Catch_Error(v_cmdDesactiverUser.ErrorMsg, v_cmdDesactiverUser.CommandText,
                              c.ng("", 63512), p_id_user.ToString());
                return false;
            }
            return true;
        }

        #endregion Désactiver User

        #region Méthodes Publiques Liste

        public void Fill_Liste_User(dsUser1 ds)

        {
            // A new adapter replaces _daListeUser on every call, so nothing carries over from an
            // earlier list fill.
            _daListeUser = _oDataObjectProvider.NewDataAdapter();

            f_Raz_Result();

            // The select text is built from six consecutive c.ng pieces. The order of the appends
            // is the order of the SQL.
            _daListeUser.SelectText = c.ng("", 60224);
            _daListeUser.SelectText += c.ng("", 63526);
            _daListeUser.SelectText += c.ng("", 57958);
            _daListeUser.SelectText += c.ng("", 61378);
            _daListeUser.SelectText += c.ng("", 63597);
            _daListeUser.SelectText += c.ng("", 61392);

            _daListeUser.AddTableMappings(c.ng("", 61969));
            // List fills have no return value. A failure goes to f_Throw_Error with the select
            // text instead.
            if (!_daListeUser.Fill(ds))
            {
                f_Throw_Error(_daListeUser.ErrorMsg,
                          _daListeUser.SelectText,
                          c.ng("", 59114), "");
            }
        }

        public void Fill_Liste_User_Admin(dsUser1 ds)

        {
            // Same pattern as Fill_Liste_User, with its own six SQL pieces and its own mapped
            // table.
            _daListeUser = _oDataObjectProvider.NewDataAdapter();

            f_Raz_Result();

            _daListeUser.SelectText = c.ng("", 62971);
            _daListeUser.SelectText += c.ng("", 60206);
            _daListeUser.SelectText += c.ng("", 61870);
            _daListeUser.SelectText += c.ng("", 59985);
            _daListeUser.SelectText += c.ng("", 59523);
            _daListeUser.SelectText += c.ng("", 58471);

            _daListeUser.AddTableMappings(c.ng("", 59826));
            // A failure is passed to f_Throw_Error, with no key value.
            if (!_daListeUser.Fill(ds))
            {
                f_Throw_Error(_daListeUser.ErrorMsg,
                              _daListeUser.SelectText,
                              c.ng("", 61217), "");
            }


        }

        public void Fill_Liste_User_ByProfil(dsUser1 ds, int p_idProfil)
        {
            f_Raz_Result();

            // A new adapter is built for each profile query.
            _daListeUser = _oDataObjectProvider.NewDataAdapter();

            // Joins each user to its rights row and its group, and returns the columns under
            // upper-case aliases.
            _daListeUser.SelectText = c.ng("SELECT right.id_user AS ID, crmp_user.abbrev_user AS ALIAS, crmp_user.nom_user AS NOM, crmp_user.rappel AS RAPPEL, crmp_user.remarque_user AS REMARQUE, crmp_user.id_groupe_user AS ID_GROUPE, crmp_groupe_user.lib_groupe_user AS LIBELLE_GROUPE, crmp_user.date_creat AS DATE_CREATION, crmp_user.date_modif AS DATE_MODIFICATION, crmp_user.annule AS ANNULE FROM crmp_user INNER JOIN crmp_rights right ON crmp_user.id_user = right.id_user INNER JOIN crmp_groupe_user ON crmp_user.id_groupe_user = crmp_groupe_user.id_groupe_user ", 59839);
            // The profile id is placed into the WHERE text by string.Format, together with the
            // fixed id_env 0 filter.
            _daListeUser.SelectText += string.Format(c.ng("WHERE right.id_groupe = {0} AND right.id_env = 0 ", 59195), p_idProfil);
            _daListeUser.SelectText += c.ng("ORDER BY right.id_user", 62879);
            _daListeUser.AddTableMappings(c.ng("", 60990));
            // The profile id is passed to f_Throw_Error as the key when the fill fails.
            if (!_daListeUser.Fill(ds))
            {
                f_Throw_Error(_daListeUser.ErrorMsg,
                              _daListeUser.SelectText,
                              c.ng("", 62771), p_idProfil.ToString());
            }


        }

        /// <summary>
        /// Renvoi l'Id du User dont on connait le login
        /// </summary>
        /// <param name="p_login">Login du User</param>
        /// <returns>Id User</returns>
        public bool GetId_ByLogin(string p_login)
        {
            f_Raz_Result();
            claDataCommand v_cmd = _oDataObjectProvider.NewDataCommand();
            // Both sides are upper-cased, so the login match ignores case. For example, a login
            // "abc" matches a stored "ABC".
            v_cmd.CommandText = c.ng("SELECT id_user FROM crmp_user WHERE UPPER(login)=", 58414) +
                                _oDataObjectProvider.SQLvalue_String(p_login.ToUpper());
            // A failed query records the login and returns false.
            if (!v_cmd.ExecuteScalar())
            {
                f_Catch_Error(v_cmd.ErrorMsg,
                              v_cmd.CommandText,
                              c.ng("", 59700), p_login);
                return false;
            }
            // When no row matches, the method returns true without setting _Result_Id. True alone
            // therefore does not mean a user was found.
            if (v_cmd.NotFound)
            {
                return true;
            }
            try
            {
                // Convert.ToInt32 accepts any numeric scalar type. A DBNull result throws
                // InvalidCastException, which leads to the catch below.
                _Result_Id = Convert.ToInt32(v_cmd.Result);
            }
            catch (Exception e)
            {
                // On a failed conversion, _Result_Id is reset to 0 and the error is recorded under
                // this method's name.
                _Result_Id = 0;
                f_Catch_Error(e.Message,
                              "",
                              System.Reflection.MethodBase.GetCurrentMethod().Name,
                              ""
                             );
                return false;
            }
            return true;
        }


        /// <summary>
        /// Renvoi l'Id du User dont on connait l'email et l'Id de l'environnement
        /// </summary>
        /// <param name="p_email">Email du User</param>
        /// <param name="p_Id_env">Environnement</param>
        /// <returns>Id User</returns>
        public bool GetId_ByEmail(string p_email, byte p_Id_env)
        {
            f_Raz_Result();
            // v_ret starts false, so a reader failure returns false, while both the no-row and the
            // found cases set it to true.
            bool v_ret = false;
            claDataReader v_rdr = _oDataObjectProvider.NewDataReader();
            // The email is lower-cased on both sides, so the match ignores case. The environment
            // id is appended as a number.
            v_rdr.CommandText = c.ng("SELECT right.id_user, right.Id_droit FROM crmp_user, crmp_rights right WHERE lower(crmp_user.email) = ",
                                       62339) + 
                                _oDataObjectProvider.SQLvalue_String(p_email.ToLower()) +
                                c.ng("", 62464) + p_Id_env.ToString();
            if (!v_rdr.ExecuteReader())
            {
                f_Catch_Error(v_rdr.ErrorMsg,
                          v_rdr.CommandText,
                              c.ng("", 57954), p_email);
            }
            else if (!v_rdr.HasRows)
            {
                // No matching row gives true with no result set, the same as GetId_ByLogin's
                // not-found case.
                v_ret = true;
            }
            else
            {
                // Only the first row is read. Column 0 must be a 16-bit integer and column 1 a
                // string, or the Get calls throw.
                v_rdr.Read();
                _Result_Id = v_rdr.GetInt16(0);
                _Result_Libelle = v_rdr.GetString(1);
                v_ret = true;
            }
            // The reader is closed on all three paths before the result is returned.
            v_rdr.Close();
            return v_ret;
        }


        public string GetPassword_ById(int p_Id_User)
        {
            claDataCommand v_cmd = _oDataObjectProvider.NewDataCommand();

            f_Raz_Result();

            // The user id is appended to the text as a number.
            v_cmd.CommandText = c.ng("SELECT mdp from crmp_user WHERE id_user=", 63317) + p_Id_User.ToString();
            if (!v_cmd.ExecuteScalar())
            {
                // A failed query goes to f_Throw_Error instead of f_Catch_Error.
                f_Throw_Error(v_cmd.ErrorMsg, v_cmd.CommandText,
                              c.ng("", 62279), p_Id_User.ToString());
                return string.Empty;
            }
            // An unknown id gives an empty string. An empty result therefore cannot be told apart
            // from a stored empty value.
            if (!v_cmd.NotFound)
            {
                return v_cmd.Result.ToString();
            }

            return string.Empty;
        }

        #endregion


        #region Groupe Généraux

        #region Fill Groupe User

        /// <summary>
        /// Récupérer le détail du Groupe User (Fill)
        /// </summary>
        /// <param name="ds">Le DataSet dsGroupeUser où on va récupérer l'information (Typed pour le moment, à implémenter en non typed)</param>
        /// <param name="p_id_groupe_user">Le Numéro du Groupe User</param>
        /// <returns>True si le Fill a réussi, False sinon</returns>

        public bool Fill_Detail_Groupe_User(dsGroupeUser0 ds, int p_id_groupe_user)
        {
            f_Raz_Result();

            // One null check builds both group adapters, because f_da_Subinitialize_Groupe_User
            // creates them together.
            if (_daCRMP_GROUPE_USER is null)
            {
                f_da_Subinitialize_Groupe_User();
            }

            // The same parameter name and group id are used for the header and the detail adapter.
            _daCRMP_GROUPE_USER.set_SelectParameters( c.ng("", 58026), p_id_groupe_user);

            // The header is read first. If it fails, the detail rows are not read.
            if (!_daCRMP_GROUPE_USER.Fill(ds))
            {
                f_Catch_Error(_daCRMP_GROUPE_USER.ErrorMsg,
                                     _daCRMP_GROUPE_USER.SelectText,
                                     c.ng("", 62397),
                                      p_id_groupe_user.ToString()
                                     );
                return false;
            }
            _daCRMP_GROUPE_USER_LIEN.set_SelectParameters( c.ng("", 58026), p_id_groupe_user);
            // The detail rows are added to the same DataSet after the header.
            if (!_daCRMP_GROUPE_USER_LIEN.Fill(ds))
            {
                f_Catch_Error(_daCRMP_GROUPE_USER_LIEN.ErrorMsg,
                                     _daCRMP_GROUPE_USER_LIEN.SelectText,
                                     c.ng("", 57674),
                                      p_id_groupe_user.ToString()
                                     );
                return false;
            }


            return true;
        }

        #endregion Fill Groupe User

        /// <summary>
        /// Mise à jour des tables Groupe User (Update)
        /// </summary>
        /// <param name="ds">DataSet</param>
        /// <returns>true si update fonctionne, false sinon</returns>
        public bool Update_Detail_Groupe_User(dsGroupeUser0 ds)
        {
            f_Raz_Result();

            // Builds the adapters when needed, so the update works without an earlier Fill on this
            // instance.
            if (_daCRMP_GROUPE_USER is null)
            { 
                f_da_Subinitialize_Groupe_User();
            }
            // The header is saved before the detail rows. Its error key is taken from
            // ds.crmp_groupe_user[0], so that table must hold a row.
            if (!_daCRMP_GROUPE_USER.Update(ds))
            {
                f_Catch_Error(_daCRMP_GROUPE_USER.ErrorMsg,
                               "",
                               c.ng("", 61594),
                               ds.crmp_groupe_user[0].id_groupe_user.ToString()
                              );
                return false;
            }
            // Applies the detail inserts and deletes, using the delete command that only this
            // adapter has.
            if (!_daCRMP_GROUPE_USER_LIEN.Update(ds))
            {
                f_Catch_Error(_daCRMP_GROUPE_USER_LIEN.ErrorMsg,
                              "",
                              c.ng("", 63664),
                              ds.crmp_groupe_user[0].id_groupe_user.ToString()
                             );
                return false;
            }
            return true;
        }


        #region Supprimer Groupe User

        /// <param name="p_id_groupe_user">Le Numéro du Groupe User à supprimer</param>
        public bool Remove_Groupe_User(int p_id_groupe_user)
        {
            f_Raz_Result();

            // One command object runs three statements in turn. The sequence stops at the first
            // failure and records that step's text.
            claDataCommand v_cmdRemoveGroupeUser = _oDataObjectProvider.NewDataCommand();

            // The first statement deletes the detail rows.
            v_cmdRemoveGroupeUser.CommandText = c.ng("DELETE * FROM crmp_groupe_user_det WHERE id_groupe_user_det = ", 61406) +
                                                p_id_groupe_user.ToString();
            if (!v_cmdRemoveGroupeUser.ExecuteNonQuery())
            {
                f_Catch_Error(v_cmdRemoveGroupeUser.ErrorMsg,
                          v_cmdRemoveGroupeUser.CommandText,
                          c.ng("", 61798), p_id_groupe_user.ToString());
                return false;
            }

            // The second statement deletes the group header row.
            v_cmdRemoveGroupeUser.CommandText = c.ng("DELETE * FROM crmp_groupe_user WHERE id_groupe_user = ", 59158) +
                                                p_id_groupe_user.ToString();
            if (!v_cmdRemoveGroupeUser.ExecuteNonQuery())
            {
                f_Catch_Error(v_cmdRemoveGroupeUser.ErrorMsg,
                          v_cmdRemoveGroupeUser.CommandText,
                          c.ng("", 62421), p_id_groupe_user.ToString());
                return false;
            }

            // The eTablePartage.User value, converted to a byte, selects which rights rows the
            // final update changes.
            byte var_IdEnv = Convert.ToByte(eTablePartage.User);
            // reparametrage des users du groupe en cours après suppression
            v_cmdRemoveGroupeUser.CommandText = c.ng("UPDATE crmp_rights SET id_droit = LE_ID_NON_RENSEIGNE WHERE id_env = ", 58285) +
                                                var_IdEnv.ToString() +
                                                c.ng("AND id_groupe = ", 60436) + p_id_groupe_user.ToString();
            if (!v_cmdRemoveGroupeUser.ExecuteNonQuery())
            {
                f_Catch_Error(v_cmdRemoveGroupeUser.ErrorMsg,
                              v_cmdRemoveGroupeUser.CommandText,
                              c.ng("", 60198), p_id_groupe_user.ToString());
                return false;
            }
            return true;
        }

        #endregion Supprimer Groupe User

        #region Méthodes Publiques Liste

        public void Fill_Liste_Groupe_User(dsGroupeUser1 ds)

        {
            f_Raz_Result();


            // Two new adapters fill two mapped tables of the same DataSet. The group list comes
            // first, and the detail list is only read after it.
            _daListe_GROUPE_USER = _oDataObjectProvider.NewDataAdapter();

            _daListe_GROUPE_USER.SelectText = c.ng("", 62782);
            _daListe_GROUPE_USER.SelectText += c.ng("", 59267);
            _daListe_GROUPE_USER.SelectText += c.ng("", 58913);
            _daListe_GROUPE_USER.AddTableMappings(c.ng("", 62720));
            if (!_daListe_GROUPE_USER.Fill(ds))
            {
                // A failure of the first fill goes to f_Throw_Error before the detail adapter is
                // created.
                f_Throw_Error(_daListe_GROUPE_USER.ErrorMsg,
                          _daListe_GROUPE_USER.SelectText,
                          c.ng("", 59459), "");
            }

            // The detail list is built from five c.ng pieces with no parameters.
            _daListe_GROUPE_DETAIL = _oDataObjectProvider.NewDataAdapter();

            _daListe_GROUPE_DETAIL.SelectText = c.ng("", 60217);
            _daListe_GROUPE_DETAIL.SelectText += c.ng("", 61988);
            _daListe_GROUPE_DETAIL.SelectText += c.ng("", 59430);
            _daListe_GROUPE_DETAIL.SelectText += c.ng("", 63033);
            _daListe_GROUPE_DETAIL.SelectText += c.ng("", 58800);
            _daListe_GROUPE_DETAIL.AddTableMappings(c.ng("", 58292));
            if (!_daListe_GROUPE_DETAIL.Fill(ds))
            {
                f_Throw_Error(_daListe_GROUPE_DETAIL.ErrorMsg,
                          _daListe_GROUPE_DETAIL.SelectText,
                          c.ng("", 61590), "");
            }
        }

        public void Fill_Liste_Groupe_ET_User(dsGroupeUser2 ds, int p_Id_env, bool p_avec_NR)

        {
            // Two enum values, converted to bytes, are placed into the SQL text. v_idApp is used
            // in the first piece and v_idEnv in later ones.
            byte v_idEnv = Convert.ToByte(eTablePartage.User);
            byte v_idApp = Convert.ToByte(eTablePartage.Groupe_User);

            f_Raz_Result();

            _daListe_GROUPE_USER = _oDataObjectProvider.NewDataAdapter();

            _daListe_GROUPE_USER.SelectText = c.ng("", 61489) + v_idApp.ToString() + c.ng("", 59441);
            _daListe_GROUPE_USER.SelectText += c.ng("", 60582);

            // A p_Id_env of -1 means no environment filter: the alternative c.ng piece is appended
            // instead of the env condition.
            if (p_Id_env!=-1) 
            { 
                _daListe_GROUPE_USER.SelectText +=
                    c.ng("WHERE crmp_right.id_user = crmp_user.id_user AND crmp_right.id_env = ", 59528) + p_Id_env.ToString() +
                    c.ng("AND ", 61157);
            }
            else
            {
                _daListe_GROUPE_USER.SelectText += c.ng("", 61358);
            }

            // When p_avec_NR is false, users whose group is the non-renseigné group are left out.
            if (!p_avec_NR)
            {
                _daListe_GROUPE_USER.SelectText += c.ng("crmp_user.id_groupe_user <> gc_id_groupe_user_non_renseigne ", 59214);
            }

            _daListe_GROUPE_USER.SelectText += c.ng("", 60801) + v_idEnv.ToString() + c.ng("", 63232);
            _daListe_GROUPE_USER.SelectText += c.ng("", 59794);

            // The same -1 rule is applied a second time, to a later part of the query.
            if (p_Id_env != -1)
            {
                _daListe_GROUPE_USER.SelectText +=
                    c.ng("", 61114) + p_Id_env.ToString() +
                    c.ng("AND ", 61157);
            }
            else
            {
                _daListe_GROUPE_USER.SelectText += c.ng("", 58998);
            }

            // Rows come back ordered by user id.
            _daListe_GROUPE_USER.SelectText += c.ng("ORDER BY crmp_user.id_user", 61997);

            // The mapping uses the typed table's own name, so the rows land in
            // ds.groupes_et_users.
            _daListe_GROUPE_USER.AddTableMappings(ds.groupes_et_users.TableName);

            if (!_daListe_GROUPE_USER.Fill(ds))
            {
                f_Throw_Error(_daListe_GROUPE_USER.ErrorMsg,
                              _daListe_GROUPE_USER.SelectText,
                              c.ng("", 59324), "");
            }

            _daListe_GROUPE_DETAIL = _oDataObjectProvider.NewDataAdapter();

            // The detail query starts with v_idEnv embedded in its text.
            _daListe_GROUPE_DETAIL.SelectText = c.ng("", 59581) + v_idEnv.ToString() + c.ng("", 62564);
            _daListe_GROUPE_DETAIL.SelectText += c.ng("", 58522);
            _daListe_GROUPE_DETAIL.SelectText += c.ng("", 59047);
            _daListe_GROUPE_DETAIL.SelectText += c.ng("", 62284);
            _daListe_GROUPE_DETAIL.SelectText += c.ng("ORDER BY id_groupe", 63299);

            // The detail rows land in ds.groupe_detail, under that table's own name.
            _daListe_GROUPE_DETAIL.AddTableMappings(ds.groupe_detail.TableName);

            if (!_daListe_GROUPE_DETAIL.Fill(ds))
            {
                f_Throw_Error(_daListe_GROUPE_DETAIL.ErrorMsg,
                              _daListe_GROUPE_DETAIL.SelectText,
                              c.ng("", 57499), "");
            }
        }

        public bool GetId_ByLibGroupe(string p_Lib_Groupe)
        {
            f_Raz_Result();
            claDataCommand v_cmd = _oDataObjectProvider.NewDataCommand();
            // The label is matched without regard to case, by upper-casing both sides.
            v_cmd.CommandText = c.ng("SELECT id_groupe_user FROM crmp_groupe_user WHERE UPPER(lib_groupe_user) = ",
                                         57610) +
                                _oDataObjectProvider.SQLvalue_String(p_Lib_Groupe.ToUpper()) + 
                                c.ng("", 62691);
            if (!v_cmd.ExecuteScalar())
            {
                f_Catch_Error(v_cmd.ErrorMsg,
                              v_cmd.CommandText,
                              c.ng("", 63420), p_Lib_Groupe);
                return false;
            }
            // A missing label returns true without setting _Result_Id.
            if (v_cmd.NotFound)
            {
                return true;
            }

            // The unboxing cast requires the scalar to be a boxed Int32. Any other numeric type
            // throws InvalidCastException here.
            _Result_Id = (Int32) v_cmd.Result;
            return true;
        }

        #endregion
        #endregion Groupe Généraux
        #endregion Methodes Publiques

        /// <summary>Code et nom des utilisateurs de l'environnement, par nom.</summary>
        public void Fill_Liste_CodeLibelle(DataSet ds, byte p_Id_env)
        {
            f_Raz_Result();
            // Uses fa_Remplir with @id_env bound as Tinyint. ISNULL keeps users without a prenom
            // in the list: nom 'A' with a NULL prenom gives 'A '.
            fa_Remplir(ds, "Fill_Liste_CodeLibelle",
                "SELECT id_user, nom + ' ' + ISNULL(prenom, '') AS nom_prenom_user FROM crmp_user WHERE id_env = @id_env ORDER BY nom, prenom",
                "crmp_user", ("@id_env", eDataType.Tinyint, p_Id_env));
        }

        /// <summary>
        /// Les utilisateurs d'un environnement (-1 : tous), actifs seulement ou aussi les désactivés, avec ou sans le
        /// compte admin.
        /// </summary>
        public void Fill_Liste_User_ByIdEnv(dsUser1 ds, int p_Id_Env, bool p_Avec_Annules, bool p_Avec_Admin)
        {
            f_Raz_Result();
            // With p_Id_Env = -1, the condition @id_env = -1 is true and every environment is
            // returned. The parameter is bound as Integer rather than Tinyint so that -1 can be
            // passed. Leaving out disabled users adds actif = 1, and leaving out the admin account
            // drops the login 'admin' in any letter case.
            fa_Remplir(ds, "Fill_Liste_User_ByIdEnv",
                "SELECT id_user, nom + ' ' + ISNULL(prenom, '') AS nom_prenom_user, email FROM crmp_user WHERE (@id_env = -1 OR id_env = @id_env)"
                + (p_Avec_Annules ? "" : " AND actif = 1") + (p_Avec_Admin ? "" : " AND LOWER(login) <> 'admin'") + " ORDER BY nom, prenom",
                "crmp_user", ("@id_env", eDataType.Integer, p_Id_Env));
        }

        /// <summary>Les commerciaux (tous les environnements).</summary>
        public void Fill_Liste_Commercial(dsCommercial0 ds)
        {
            f_Raz_Result();
            // Reads every column of every commercial row, with no filter and no parameter.
            fa_Remplir(ds, "Fill_Liste_Commercial", "SELECT * FROM crmp_commercial", "crmp_commercial");
        }
    }
}
