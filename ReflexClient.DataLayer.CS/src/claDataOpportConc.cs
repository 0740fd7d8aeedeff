/*
 * Reads and writes competitor rows (crmd_Opport_Conc) that belong to an opportunity, and answers
 * small lookup and count questions about them. Detail reads and saves share one adapter, which is
 * built lazily on first use and kept in a field; the competitor list uses a second lazily built
 * adapter. Delete, lookup and count methods each build a one-off command. Scalar answers are not
 * returned directly: they are left in the inherited _Result_Id or _Result_Count fields, which
 * f_Raz_Result resets first, and the method returns true or false for success.
 */
using System;
using ReflexClient.Common;

namespace ReflexClient.DataLayer
{
    /// <summary>
    /// Inherits _Id_env, _oDataObjectProvider, the result fields and the error helpers from
    /// claDataAccess4.
    /// </summary>
    public class claDataOpportConc : claDataAccess4
    {
#region New

        /// <summary>
        /// Only passes the environment id and the database object to the base class; the adapters
        /// stay null until first used.
        /// </summary>
        public claDataOpportConc(byte p_Id_env, claDataBaseReflex p_Base)
           : base(p_Id_env, p_Base)
        { }

#endregion  New


#region SQL Command and Adapter

        /// <summary>
        /// Shared by Fill_Detail_Opport_Conc and Update_Detail_Opport_Conc, so a save works on the
        /// same adapter configuration that loaded the dataset.
        /// </summary>
        CalreVo.Data.claDataAdapter _Adapter4_Conc_Write;


        /// <summary>
        /// Configures the detail adapter once: the table mapping, the select text and its key
        /// parameter, then the write, insert and where parameters, and finally the write commands.
        /// </summary>
        void f_Adapter1_Conc_Write()
        {
            _Adapter4_Conc_Write = _oDataObjectProvider.NewDataAdapter();

            // Maps the adapter onto the crmd_Opport_Conc table of the target dataset.
            _Adapter4_Conc_Write.AddTableMappings("crmd_Opport_Conc");
            // The single select parameter binds @wid_Opport_Conc to the Id_Opport_Conc column, so
            // a fill loads at most the rows carrying that key.
            _Adapter4_Conc_Write.AddSelectParameter("@wid_Opport_Conc", "Id_Opport_Conc", CalreVo.Data.eDataType.Decimal, false);
            _Adapter4_Conc_Write.SelectText = "SELECT id_Env, Id_Opport_Conc, id_opport, id_contact, Keydate_conc, id_societe, id_niv_concur, memo_conc, montant_eval, objet_conc, annule FROM crmd_Opport_Conc WHERE id_env = @wid_env AND id_Opport_Conc = @wid_Opport_Conc";
            // Each write parameter pairs a parameter name with the dataset column whose value it
            // carries when the row is saved.
            _Adapter4_Conc_Write.AddWriteParameter("w_Keydate_conc__WhrOf_", "Keydate_conc", CalreVo.Data.eDataType.Date, false);
            _Adapter4_Conc_Write.AddWriteParameter("w_objet_conc__WhrOf_", "objet_conc", CalreVo.Data.eDataType.String, false);
            _Adapter4_Conc_Write.AddWriteParameter("w_montant_eval__WhrOf_", "montant_eval", CalreVo.Data.eDataType.Decimal, false);
            _Adapter4_Conc_Write.AddWriteParameter("w_annule__WhrOf_", "annule", CalreVo.Data.eDataType.Boolean, false);
            _Adapter4_Conc_Write.AddWriteParameter("w_id_niv_concur__WhrOf_", "id_niv_concur", CalreVo.Data.eDataType.Tinyint, false);
            _Adapter4_Conc_Write.AddWriteParameter("w_id_Opport_Conc__WhrOf_", "id_Opport_Conc", CalreVo.Data.eDataType.Decimal, false);
            _Adapter4_Conc_Write.AddWriteParameter("w_memo_conc__WhrOf_", "memo_conc", CalreVo.Data.eDataType.Decimal, false);
            // Only the key, the opportunity id and the environment id are registered as insert
            // parameters.
            _Adapter4_Conc_Write.AddInsertParameter("@wid_Opport_Conc", "Id_Opport_Conc", CalreVo.Data.eDataType.Decimal, false);
            _Adapter4_Conc_Write.AddInsertParameter("id_opport", "id_opport", CalreVo.Data.eDataType.Decimal, false);
            _Adapter4_Conc_Write.AddInsertParameter("id_Env", "id_Env", CalreVo.Data.eDataType.Tinyint, false);
            // Updates are keyed on Id_Opport_Conc through this where parameter.
            _Adapter4_Conc_Write.AddWhereParameter("@wid_Opport_Conc", "Id_Opport_Conc", CalreVo.Data.eDataType.Decimal, false);
            // Called last, after every parameter above has been registered on the adapter.
            _Adapter4_Conc_Write.BuildWriteCommands();

#region CstAdd_Column
#endregion CstAdd_Column

        }


#endregion SQL Command and Adapter


#region Constructor and destructor

#endregion Constructor and destructor


#region Public

        /// <summary>
        /// Puts neutral defaults into a new row before it is filled in: zero ids, empty texts, a
        /// zero amount, and not cancelled. Keydate_conc is left untouched.
        /// </summary>
        public void Init_Row_Opport_Conc(dsOpportConc0.crmd_opport_concRow Row)
        {
            // The environment comes from the instance, so new rows always belong to the
            // environment this data object was created for.
            Row.id_env = _Id_env;
            Row.id_contact = 0;
            Row.id_opport_conc = 0;
            Row.annule = false;
            Row.montant_eval = 0;
            Row.id_societe = 0;
            Row.id_opport = 0;
            Row.memo_conc = "";
            Row.objet_conc = "";
            Row.id_niv_concur = 0;
        }


        /// <summary>
        /// Remplit un argument dsOpportConc0.
        /// </summary>
        /// <param name="ds">
        /// dataset dsOpportConc0 à remplir.
        /// </param>
        /// <param name="p_id_Opport_Conc">
        /// ID opport_conc à lire.
        /// </param>
        /// <returns>
        ///	true si OK
        /// </returns>
        public bool Fill_Detail_Opport_Conc(dsOpportConc0 ds, int p_id_Opport_Conc)
        {
            // Lazy creation: the first call of either detail method builds the adapter, and later
            // calls reuse it.
            if (_Adapter4_Conc_Write == null) f_Adapter1_Conc_Write();

            // Only the key has to be set per call; the rest of the configuration is kept from the
            // first build.
            this._Adapter4_Conc_Write.set_SelectParameters("@wid_Opport_Conc", p_id_Opport_Conc);

            // On failure, the error message, the SQL text and the requested id go to
            // f_Catch_Error, and the caller gets false instead of an exception.
            if (!this._Adapter4_Conc_Write.Fill(ds))
            {
                f_Catch_Error(_Adapter4_Conc_Write.ErrorMsg, _Adapter4_Conc_Write.SelectText, "Fill_by_IDOpportConc", p_id_Opport_Conc.ToString());
                return false;
            }
            return true;
        }


        /// <summary>
        /// Enregistre les modifs de l'opport dans ds.
        /// Doit être administré après un Fill_Detail_Opport_Conc.
        /// </summary>
        /// <param name="ds">
        /// dataset dsOpportConc0 à écrire.
        /// </param>
        /// <returns>
        ///	true si OK
        /// </returns>
        public bool Update_Detail_Opport_Conc(dsOpportConc0 ds)
        {
            // Same lazy build as in Fill_Detail_Opport_Conc, so the update works even if it is the
            // first call on this instance.
            if (_Adapter4_Conc_Write == null) f_Adapter1_Conc_Write();

            // Writes back the changes recorded in ds; the error report uses the first row's
            // opportunity id as context.
            if (!this._Adapter4_Conc_Write.Update(ds))
            {
                f_Catch_Error(_Adapter4_Conc_Write.ErrorMsg, _Adapter4_Conc_Write.SelectText, "Update_Detail_Opport_Conc", ds.crmd_opport_conc[0].id_opport.ToString());
                return false;
            }
            return true;
        }


        /// <summary>
        /// Read-only adapter for the competitor list of one opportunity, built on first use by
        /// f_Adapter1_ListeConc.
        /// </summary>
        CalreVo.Data.claDataAdapter _Adapter1_ListeConc;

        void f_Adapter1_ListeConc()
        {
            _Adapter1_ListeConc = _oDataObjectProvider.NewDataAdapter();

            // Uses implicit inner joins, so a competitor row is listed only if its contact,
            // competitor level and company all exist. DISTINCT removes duplicate joined rows. The
            // filter is on the opportunity only.
            _Adapter1_ListeConc.SelectText = "SELECT DISTINCT " +
                                        "O.id_Env, O.Id_Opport_Conc, O.id_opport, Keydate_conc, S.nom AS nom_Soc, C.nom AS Contact, N.nom AS Concurrent, montant_eval, objet_conc, O.id_contact, O.id_societe, O.id_niv_concur, O.memo_conc, O.annule " +
                                        "FROM crmd_Opport_Conc AS O, crmd_contact AS C, crmd_Niv_concur AS N, crmd_societe AS S " +
                                        "WHERE O.id_opport = @wid_opport " +
                                        "AND O.id_contact = C.id_contact " +
                                        "AND O.id_niv_concur = N.id_niv_concur " +
                                        "AND O.id_societe = S.id_societe ";

            // The opportunity id is the only parameter this query takes.
            _Adapter1_ListeConc.AddSelectParameter("@wid_opport", "Opport", CalreVo.Data.eDataType.Decimal, false);
            _Adapter1_ListeConc.BuildWriteCommands();
        }

        /// <summary>
        /// Récupère la liste des concurrents d'une opport
        /// </summary>
        /// <param name="ds">Dataset à renseigner</param>
        public void Fill_Liste_Opport_Conc(dsOpportConc1 ds, int p_id_opport)
        {
            // Both branches set the opportunity parameter; the first one builds the adapter before
            // setting it.
            if (this._Adapter1_ListeConc == null)
            {
                f_Adapter1_ListeConc();
                this._Adapter1_ListeConc.set_SelectParameters("@wid_opport", p_id_opport);
            }
            else
                this._Adapter1_ListeConc.set_SelectParameters("@wid_opport", p_id_opport);

            // Unlike the detail methods, a failed list fill goes to f_Throw_Error and returns
            // nothing.
            if (!_Adapter1_ListeConc.Fill(ds))
                f_Throw_Error(_Adapter1_ListeConc.ErrorMsg, _Adapter1_ListeConc.ErrorMsg, "Fill_Liste_Opport_Conc", p_id_opport.ToString());
        }

         /// <summary>
        /// Efface un Opport_Conc dans  DataBase.
        /// </summary>
        /// <param name="p_id_Opport_Conc">
        /// ID Opport_Conc à effacer.
        /// </param>
        /// <returns>
        ///	true si OK
        /// </returns>
        public bool Remove_Opport_Conc(Int32 p_id_Opport_Conc)
        {
            // A fresh command for each call; the row is chosen by its id alone.
            CalreVo.Data.claDataCommand LoCmd = _oDataObjectProvider.NewDataCommand();
            LoCmd.CommandText = "DELETE FROM crmd_Opport_Conc WHERE id_Opport_Conc = " + p_id_Opport_Conc.ToString();
            if (!LoCmd.ExecuteNonQuery())
            {
                f_Catch_Error(LoCmd.ErrorMsg, LoCmd.CommandText, "Remove_Opport_Conc", p_id_Opport_Conc.ToString());
                return false;
            }
            return true;
        }



        /// <summary>
        /// Read opport de la societe de l'opor  via id opport.
        /// </summary>
        /// <returns>
        ///	true si OK
        /// </returns>
        public bool GetIdSociete_ByOpport(int p_id_opport)
        {
            CalreVo.Data.claDataCommand ocmd = _oDataObjectProvider.NewDataCommand();
            // Clears the previous result first, so a NotFound read returns true without this
            // method writing any id.
            f_Raz_Result();
            ocmd.CommandText = "SELECT id_societe FROM crmd_Opport WHERE id_opport = " + p_id_opport.ToString();
            if (!ocmd.ExecuteScalar())
            {
                f_Catch_Error(ocmd.ErrorMsg, ocmd.CommandText, "GetIdSociete_ByOpport", p_id_opport.ToString());
                return false;
            }
            // No matching opportunity still counts as success; callers must tell that case apart
            // through the reset result field.
            if (ocmd.NotFound) return true;
            // The company id is stored in _Result_Id rather than returned.
            _Result_Id = (int)ocmd.Result;
            return true;
        }

        /// <summary>
        /// Count par IdSociete.
        /// </summary>
        /// <param name="p_Id_Societe"></param>
        /// <returns>
        ///	true si OK
        /// </returns>
        public bool Count_BySociete(int p_Id_Societe)
        {
            CalreVo.Data.claDataCommand ocmd = _oDataObjectProvider.NewDataCommand();
            f_Raz_Result();
            // Counts every row for the company, cancelled ones included, and leaves the number in
            // _Result_Count.
            ocmd.CommandText = "SELECT COUNT(*) FROM crmd_Opport_Conc WHERE id_societe = " + p_Id_Societe.ToString() + "";
            if (!ocmd.ExecuteScalar())
            {
                f_Catch_Error(ocmd.ErrorMsg, ocmd.CommandText, "Count_BySociete", p_Id_Societe.ToString());
                return false;
            }
            _Result_Count = (int)ocmd.Result;
            return true;
        }

        public int Count_ByOpport_Societe(int p_Id_Opport, int p_Id_Societe, int p_Id_Opport_conc_exclu)
        {
            CalreVo.Data.claDataCommand ocmd = _oDataObjectProvider.NewDataCommand();
            f_Raz_Result();
            // Counts only rows that are not cancelled for this opportunity and company pair,
            // skipping one row id. For example, with opportunity 5, company 3 and excluded id 12,
            // every active row for 5 and 3 is counted except row 12 itself.
            ocmd.CommandText = "SELECT COUNT(*) FROM crmd_Opport_Conc WHERE id_societe = " + p_Id_Societe.ToString() + " AND id_opport = " + p_Id_Opport.ToString() + " AND id_Opport_Conc <> " + p_Id_Opport_conc_exclu.ToString() + " AND annule = 0";
            if (!ocmd.ExecuteScalar())
            {
                f_Catch_Error(ocmd.ErrorMsg, ocmd.CommandText, "Count_ByOpport_Societe", p_Id_Societe.ToString());
                return 0;
            }
            else
                _Result_Count = (int)ocmd.Result;

            return -1;
        }

#endregion Public


        /// <summary>Nombre de fiches concurrents actives qui citent le contact (Result_Count).</summary>
        public bool Count_ByContact(int p_id_contact)
        {
            // Hands the query to fa_Compter with a typed parameter tuple and passes the contact id
            // as text for error context; cancelled rows are not counted.
            return fa_Compter("Count_ByContact", p_id_contact.ToString(),
                "SELECT COUNT(*) FROM crmd_opport_conc WHERE id_contact = @id_contact AND annule = 0", ("@id_contact", CalreVo.Data.eDataType.Integer, p_id_contact));
        }

        /// <summary>Id du concurrent de l'environnement qui porte cet objet (casse ignorée), 0 si aucun.</summary>
        public bool GetId_ByObjet(string p_objet)
        {
            // UPPER on both sides makes the match ignore case, so "Acme" and "ACME" find the same
            // row. When several rows match, TOP 1 with ORDER BY returns the lowest id_opport_conc.
            return fa_Lire_Id("GetId_ByObjet", p_objet,
                "SELECT TOP 1 id_opport_conc FROM crmd_opport_conc WHERE id_env = @id_env AND UPPER(objet_conc) = UPPER(@objet) ORDER BY id_opport_conc",
                ("@id_env", CalreVo.Data.eDataType.Tinyint, _Id_env), ("@objet", CalreVo.Data.eDataType.String, p_objet));
        }
    }
}
