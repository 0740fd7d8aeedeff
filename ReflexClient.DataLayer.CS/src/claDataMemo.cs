/*
 * Reads, counts and writes memo rows of crmd_memo that are attached to records of one other table,
 * fixed when the object is built. The constructor prepares three adapters: detail reads and
 * updates share the write adapter and the same dsMemo0 dataset. For the list, a caller first sets
 * the ListeParam_* properties and then calls Fill_Liste_Parametrable_Notes. It builds one SELECT
 * per listed table and joins them with UNION, or it sums per-table counts. Each public method
 * begins with f_Raz_Result and reports through inherited state such as _LastRequest, _Result_Count
 * and the error helpers.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

using ReflexClient.Common;

using CalreVo.Data;
using CalreVo.Kernel;
using System.Windows;

namespace ReflexClient.DataLayer
{
    public partial class claDataMemo : claDataEntity
    {
        #region Variables
        //Taille du champ memo
        public const int ctNB_CHAR_MEMO = 500;

        private const string ctFILTRE_MES_SOCIETES = "filtre_mes_societes";
        private const string ctFILTRE_MES_OPPORT = "filtre_mes_opport";
        
        //ID Memo à rentrer en paramètre obligatoire
        private int _ListeParam_Id_Memo = -1;

        //Pour la liste des mémos
        private string _ListeParam_SQL_Colonne_Mes_Societes = "";
        /// <summary>
        /// Group counterpart of the company column SQL; it is exposed as a property, and the shown
        /// query builder does not read it directly.
        /// </summary>
        private string _ListeParam_SQL_Colonne_Mes_Societes_Groupe = "";

        //Paramètres possibles concernant la liste d'objets à récupérer
        private SortedList<eSchemaTable, string> _ListeParam_Liste_Tables = new SortedList<eSchemaTable, string>();
        /// <summary>
        /// Semicolon-separated list of record ids; Fill_Liste_Parametrable_Notes rewrites it in
        /// place into a parenthesised comma list before any per-table query reads it.
        /// </summary>
        private string _ListeParam_Filtre_Fiches = "";
        /// <summary>
        /// Label text inserted into the column list for the contact, devis and purchase-request
        /// branches of the query builder.
        /// </summary>
        private string _LibSansSoc = "";

        //ID de la table du mémo
        private eSchemaTable _Id_Table;

        //Data adapters
        private claDataAdapter _daSelect;
        /// <summary>
        /// Shared by Fill_Detail_Memo and Update_Detail_Memo, so its select parameter and write
        /// commands must stay consistent with one dsMemo0 layout.
        /// </summary>
        private claDataAdapter _daWrite;
        private claDataAdapter _daDelete;

        #endregion

        #region Constructeur
        /// <summary>
        /// The base class is always bound to crmd_memo, whatever p_Id_Table is; p_Id_Table only
        /// names the table the memos belong to.
        /// </summary>
        public claDataMemo(Byte p_Id_env, claUserInfo p_UserInfo, claDataBaseReflex p_Base, eSchemaTable p_Id_Table) : base(p_Id_env, p_UserInfo, p_Base, eSchemaTable.crmd_memo)
        {
            // Must be set before the adapters are built, because f_Build_Select_Adapter reads
            // _Id_Table when it composes its select text.
            _Id_Table = p_Id_Table;

            f_Build_Select_Adapter();
            f_Build_Write_Adapter();
            f_Build_Delete_Adapter();
        }
        #endregion

        private void f_Build_Delete_Adapter()
        {
            _daDelete = _oDataObjectProvider.NewDataAdapter();
            _daDelete.AddTableMappings("crmd_memo");
            _daDelete.DeleteText = "DELETE FROM crmd_memo WHERE id_memo = @id_memo";
            _daDelete.AddDeleteParameter("@id_memo", "id_memo", eDataType.Integer, false);
        }

        #region Propriétés
        public string ListeParam_SQL_Colonne_Mes_Societes
        {
            get { return _ListeParam_SQL_Colonne_Mes_Societes; }
            set { _ListeParam_SQL_Colonne_Mes_Societes = value; }
        }

        public string ListeParam_SQL_Colonne_Mes_Societes_Groupe
        {
            get { return _ListeParam_SQL_Colonne_Mes_Societes_Groupe; }
            set { _ListeParam_SQL_Colonne_Mes_Societes_Groupe = value; }
        }

        public int ListeParam_Id_Memo
        {
            get { return _ListeParam_Id_Memo; }
            set { _ListeParam_Id_Memo = value; }
        }

        /// <summary>
        /// The keys are the tables to query and the values are the alias placed first in each
        /// select list. Because it is a SortedList, the UNION branches follow enum key order; an
        /// empty list makes Fill_Liste_Parametrable_Notes return without doing anything.
        /// </summary>
        public SortedList<eSchemaTable, string> ListeParam_Liste_Tables
        {
            get { return _ListeParam_Liste_Tables; }
            set { _ListeParam_Liste_Tables = value; }
        }

        public string ListeParam_Filtre_Fiches
        {
            get { return _ListeParam_Filtre_Fiches; }
            set { _ListeParam_Filtre_Fiches = value; }
        }

        public string Lib_SansSociete
        {
            get { return _LibSansSoc; }
            set { _LibSansSoc = value; }
        }

        #endregion

        #region CRUD

        /// <summary>
        /// Built once in the constructor from ctNB_CHAR_MEMO, _Id_env and _Id_Table, so these
        /// values are fixed into the select text for the object's lifetime.
        /// </summary>
        private void f_Build_Select_Adapter()
        {
            //Select
            this._daSelect = _oDataObjectProvider.NewDataAdapter();

            _daSelect.SelectText = "" + ctNB_CHAR_MEMO.ToString() + "" + _Id_env.ToString() + "" + Convert.ToInt32(_Id_Table).ToString() + "";
            _daSelect.AddSelectParameter("", "", eDataType.Integer, false);
            _daSelect.AddSelectParameter("", "", eDataType.Smallint, false);
            // Maps results onto the crmd_memo table of dsMemo0, the same table name that the write
            // adapter uses.
            _daSelect.AddTableMappings(new dsMemo0.crmd_memoDataTable().TableName);
        }

        /// <summary>
        /// Columns added with AddInsertParameter, AddWriteParameter and AddWhereParameter are all
        /// tied to dsMemo0 columns. BuildWriteCommands is called only after every parameter and the
        /// table mapping are registered.
        /// </summary>
        private void f_Build_Write_Adapter()
        {
            //---------------------------------------------
            // Règles pour définir requêtes  
            // et parcours SELECT, INSERT, UPDATE, DELETE :
            // Pas de colonenne nom format, code_size,
            // address... => sinon erreur à la lecture 
            // des bindigns
            // Si problème delete_key, ou insert_key
            // passer is_readwrite à false
            //---------------------------------------------

            dsMemo0.crmd_memoDataTable dtMemo = new dsMemo0.crmd_memoDataTable();

            //Update/Insert:
            _daWrite = _oDataObjectProvider.NewDataAdapter();

            //Select Détail mémo
            _daWrite.AddSelectParameter(dtMemo.id_memoColumn, false);
            // Reloads one memo by @id_memo, the select parameter registered just above;
            // Fill_Detail_Memo sets its value before each fill.
            _daWrite.SelectText = "SELECT [id_memo], [id_user_creation], [date_creation], [date_modif], [id_user_modif], [id_env], [id_cle_table], [titre], [memo]" +
                     ", [id_categorie_memo], [date_consultation], [annule] FROM [crmd_memo] WHERE [id_memo] = @id_memo";

            //Infos génériques:
            _daWrite.AddInsertParameter(dtMemo.id_tableColumn, false);
            _daWrite.AddInsertParameter(dtMemo.id_user_creationColumn, false);
            _daWrite.AddInsertParameter(dtMemo.id_memoColumn, false);
            _daWrite.AddWriteParameter(dtMemo.date_consultationColumn, false);
            _daWrite.AddWriteParameter(dtMemo.id_user_modifColumn, false);
            _daWrite.AddWriteParameter(dtMemo.titreColumn, false);
            _daWrite.AddWriteParameter(dtMemo.annuleColumn, false);

            _daWrite.AddInsertParameter(dtMemo.id_envColumn, false);
            _daWrite.AddInsertParameter(dtMemo.id_cle_tableColumn, false);
            _daWrite.AddInsertParameter(dtMemo.date_creationColumn, false);
            _daWrite.AddWriteParameter(dtMemo.date_modifColumn, false);
            _daWrite.AddWriteParameter(dtMemo.memoColumn, false);
            _daWrite.AddWriteParameter(dtMemo.id_categorie_memoColumn, false);
            _daWrite.AddWhereParameter(dtMemo.id_memoColumn, false);
            _daWrite.AddTableMappings(dtMemo.TableName);
            _daWrite.BuildWriteCommands();
        }

        /// <summary>
        /// Cette fonction permet de charger le détail d'un mémo, donc le charge son binding source correspondant
        /// </summary>
        /// <param name="ds">Dataset contenant tous les mémos</param>
        /// <param name="p_id_memo">Id du mémo que l'on souhaitesafficher</param>
        /// <returns></returns>
        public bool Fill_Detail_Memo(dsMemo0 ds, int p_id_memo)
        {
            //Remise à zéro des messages d'erreurs
            f_Raz_Result();

            //Remplissage du dataset avec la requête de sélection
            _daWrite.set_SelectParameters("@id_memo", p_id_memo);
            // On failure the error is recorded with the select text, the context "memo_fill" and
            // the id, and false is returned instead of throwing.
            if (!_daWrite.Fill(ds))
            {
                //Erreur
                base.f_Catch_Error(_daWrite.ErrorMsg, _daWrite.SelectText, "memo_fill", p_id_memo.ToString());
                return false;
            }
            return true;
        }

        /// <summary>
        /// Cette fonction permet de mettre à jour le contenu d'un mémo existant (que les champs mémo, date de consultation, catégorie et user de modif)
        /// </summary>
        /// <param name="ds">Dataset contenant le mémo à mettre à jour</param>
        /// <returns></returns>
        public bool Update_Detail_Memo(dsMemo0 ds)
        {
            //Remise à zéro des messages d'erreurs
            f_Raz_Result();
            //Mise à jour du mémo
            if (!_daWrite.Update(ds))
            {
                // Building this message reads row 0 of crmd_memo, so the dataset must hold at
                // least one memo row when the update fails.
                base.f_Catch_Error(_daWrite.ErrorMsg, _daWrite.SelectText, "mine_list_update", ds.crmd_memo[0].id_memo.ToString());
                return false;
            }
            return true;
        }
        #endregion

        /// <summary>
        /// Appends "alias.column, " for each column of p_Table that the client checked in
        /// _dt_Champs and that is not already in p_Liste_Champs_NA. Each appended name is then
        /// added to that list, so a later call with the same list cannot add it twice. Example:
        /// with titre excluded and only date_creation checked, p_Requete gains "mm.date_creation,
        /// ". The trailing comma is trimmed later by the caller.
        /// </summary>
        private void f_Construire_Requete_Parametrable(ref DataTable p_Table, ref List<string> p_Liste_Champs_NA, ref string p_Requete, string p_Alias)
        {
            //Remise à zéro des messages d'erreurs
            f_Raz_Result();
            
            foreach (DataColumn ocolumn in p_Table.Columns)
            {
                //Filtre la liste des champs sélectionnable par le client (pour savoir lesquelles sont accessibles)
                if (!_dt_Champs.FieldChecked(ocolumn.ColumnName))
                    continue;

                //Filtre les champs non accessibles pour le module concerné (elles ont été ajoutées par le construire référentiel commun)
                if (p_Liste_Champs_NA.Contains(ocolumn.ColumnName))
                    continue;
                
                p_Requete += p_Alias + "." + ocolumn.ColumnName + ", ";

                p_Liste_Champs_NA.Add(ocolumn.ColumnName);
            }
        }

        /// <summary>
        /// Returns early, leaving ds and the count untouched, when no table is listed. A Count
        /// request sets _Result_Count and returns; a Fill request fills ds; any other request only
        /// records the SQL in _LastRequest.
        /// </summary>
        public void Fill_Liste_Parametrable_Notes(DataSet ds, eDemandeRequeteSQL p_Demande_Requete)
        {
            String sSQL = null;
            claDataAdapter oDA = null;
            claDataCommand odc = null;

            ReflexClient.Common.dsMemo0.crmd_memoDataTable p_Table_Parametrable = new dsMemo0.crmd_memoDataTable();

            //Remise à zéro des messages d'erreurs
            f_Raz_Result();

            bool bHasCriteria = false;
            if (_ListeParam_Liste_Tables.Count == 0)
                return;
            // Example: "12;15" becomes " (12,15) ". The field itself is overwritten, so each
            // branch built below reads the wrapped form.
            if (!String.IsNullOrWhiteSpace(_ListeParam_Filtre_Fiches))
                _ListeParam_Filtre_Fiches = " (" + _ListeParam_Filtre_Fiches.Trim().Replace(";", ",") + ") ";
            // Each table contributes one SELECT from the per-table builder. The flag makes the
            // union keyword go only between branches, never before the first.
            foreach (KeyValuePair<eSchemaTable, string> kvp in _ListeParam_Liste_Tables)
            {
                // Count uses UNION ALL because plain UNION would merge equal counts; two branches
                // returning 5 and 5 would collapse to one row and sum to 5 instead of 10.
                if (bHasCriteria)
                    sSQL += p_Demande_Requete == eDemandeRequeteSQL.Count ? " UNION ALL " : " UNION ";

                sSQL += "" + f_Construire_Requete_Parametrable(p_Demande_Requete, kvp.Key, kvp.Value) + "";

                bHasCriteria = true;
            }

            //Calcul du nombre de résultats
            if (p_Demande_Requete == eDemandeRequeteSQL.Count)
            {
                odc = _oDataObjectProvider.NewDataCommand();
                // The derived table t(nb) names the single COUNT(*) column of every branch nb, so
                // SUM adds the per-table counts; counts 3 and 4 give 7.
                odc.CommandText = "SELECT SUM(nb) FROM (" + sSQL + ") t(nb)";

                _LastRequest = odc.CommandText;

                if (!odc.ExecuteScalar())
                {
                    // The failing query text is put on the Windows clipboard before the error is
                    // thrown, so the user can paste it.
                    System.Windows.Forms.Clipboard.SetDataObject(_LastRequest, true);
                    f_Throw_Error(odc.ErrorMsg, odc.CommandText, "", "");
                }
                // Reached only when ExecuteScalar succeeded or the error helper returned; the
                // scalar result is cast directly to int.
                _Result_Count = (int)odc.Result;
                return;
            }
            //Remplissage de la collection client devant contenir les notes
            oDA = _oDataObjectProvider.NewDataAdapter();

            oDA.SelectText = sSQL;
            oDA.AddTableMappings(p_Table_Parametrable.TableName);
            // Only the stored copy has each " UNION " replaced by line breaks for display; the
            // adapter runs the unmodified sSQL.
            _LastRequest = oDA.SelectText.Replace(" UNION ", Environment.NewLine + Environment.NewLine + "" + Environment.NewLine);

            // The SQL and _LastRequest are ready at this point, so non-Fill requests can read the
            // query without running it.
            if (p_Demande_Requete != eDemandeRequeteSQL.Fill)
                return;

            if (!oDA.Fill(ds))
            {
                System.Windows.Forms.Clipboard.SetDataObject(_LastRequest, true);
                base.f_Throw_Error(oDA.ErrorMsg, oDA.SelectText, "mine_param_list", "");
            }
        }

        /// <summary>
        /// Builds one branch of the union for a single table: a select list, a join text and a
        /// WHERE restriction. For a Count request it returns "SELECT COUNT(*) FROM joins WHERE
        /// restriction", and otherwise "SELECT columns FROM joins WHERE restriction". sAlias is
        /// placed first in the select list.
        /// </summary>
        private string f_Construire_Requete_Parametrable(eDemandeRequeteSQL p_Demande_Requete, eSchemaTable p_Id_Table, string sAlias)
        {
            int iIdTable = Convert.ToInt32(p_Id_Table);

            ReflexClient.Common.dsMemo0.crmd_memoDataTable p_Table_Parametrable = new dsMemo0.crmd_memoDataTable();

            String sSQL_Result = "";
            String SQL_Requete = "";
            String sSQL_Colonnes = "";
            String sNA_Societe_SQL = "";
            String Jointures = "";
            String sNA_DtSel_SQL = "";
            String Requete_Restr_Filtre = "";
            String sRecent = "";

            //Champs supplémentaires défaut
            SQL_Requete = "" + sAlias + "";

            // Concatenating a DataColumn uses its ToString, which gives the column name when no
            // expression is set. The memo text is cut to ctNB_CHAR_MEMO characters; with 500 it
            // reads as LEFT(memo, 500).
            if (_dt_Champs.FieldChecked("memo"))
                SQL_Requete += "," + "1, LEFT(" + p_Table_Parametrable.memoColumn + ", " + ctNB_CHAR_MEMO + ")";

            //Champs supplémentaires non accessibles (pour complément JOIN du requetage automatique)
            List<String> p_Liste_Champs_NA = new List<String>();
            // Pre-seeding titre and memo keeps the automatic column pass from adding them again,
            // because memo may already be selected in truncated form above.
            p_Liste_Champs_NA.Add(p_Table_Parametrable.titreColumn.ColumnName);
            p_Liste_Champs_NA.Add("memo");

            //Requetage automatique pour champs sélectionnables de l'alias
            System.Data.DataTable dtm = p_Table_Parametrable;
            // Adds every other checked crmd_memo column under alias mm and extends
            // p_Liste_Champs_NA with what it added.
            f_Construire_Requete_Parametrable(ref dtm, ref p_Liste_Champs_NA, ref SQL_Requete, "mm");
            // Each table kind picks its own restriction helpers and joins. Company, establishment,
            // group and contact start sNA_Societe_SQL at "1" before the helpers receive it by ref;
            // the opportunity branches pass it on without setting it.
            switch (p_Id_Table)
            {
                case eSchemaTable.societe:
                    {
                        sSQL_Colonnes += "";
                        sNA_Societe_SQL = "1";

                        //Restriction société
                        fa_Construire_SQL_Colonne_Mes_Societes(ref sNA_Societe_SQL, ref sNA_DtSel_SQL, "");
                        fa_Construire_SQL_Restriction_Mes_Societes(ref Requete_Restr_Filtre);
                        Jointures += "";

                        // Appends the joins the user's company restriction needs, taken from the
                        // alias list of _oUserInfo.Restriction_Societe.
                        claDataMeta_VB.Construire_SQL_Liste_Jointures(Convert.ToInt32(eSchemaTable.societe), "societe", _oUserInfo.Restriction_Societe.Liste_TableAliasMeta, ref Jointures);

                        //Filtre Fiches
                        if (!string.IsNullOrWhiteSpace(_ListeParam_Filtre_Fiches))
                        {
                            sRecent = " AND " + _ListeParam_Filtre_Fiches;
                        }
                        break;
                    }

                case eSchemaTable.etablissement:
                    {
                        sSQL_Colonnes += "";
                        sNA_Societe_SQL = "1";
                        
                        //Restriction établissement
                        fa_Construire_SQL_Colonne_Mes_Societes(ref sNA_Societe_SQL, ref sNA_DtSel_SQL, "");
                        fa_Construire_SQL_Restriction_Mes_Societes(ref Requete_Restr_Filtre);
                        fa_Construire_SQL_Restriction_Mes_Etablissements(ref Requete_Restr_Filtre, true);
                        Jointures += "";
                        Jointures += "";

                        claDataMeta_VB.Construire_SQL_Liste_Jointures(Convert.ToInt32(eSchemaTable.societe), "societe", _oUserInfo.Restriction_Societe.Liste_TableAliasMeta, ref Jointures);
                        // Establishment records need both company and establishment restriction
                        // joins, in that order.
                        claDataMeta_VB.Construire_SQL_Liste_Jointures(Convert.ToInt32(eSchemaTable.etablissement), "etablissement", _oUserInfo.Restriction_Etablis.Liste_TableAliasMeta, ref Jointures);

                        //Filtre Fiches
                        if (!string.IsNullOrWhiteSpace(_ListeParam_Filtre_Fiches))
                        {
                            sRecent = " AND " + _ListeParam_Filtre_Fiches;
                            SqlTools.addOr(ref sRecent, " AND " + _ListeParam_Filtre_Fiches);
                        }   
                        break;
                    }

                case eSchemaTable.groupe:
                    {
                        sSQL_Colonnes += "";
                        sNA_Societe_SQL = "1";

                        fa_Construire_SQL_Colonne_Mes_Groupes(ref sNA_Societe_SQL, ref sNA_DtSel_SQL, "");
                        fa_Construire_SQL_Restriction_Mes_Groupes(ref Requete_Restr_Filtre);
                        Jointures += "";

                        //Filtre Fiches
                        if (!string.IsNullOrWhiteSpace(_ListeParam_Filtre_Fiches))
                        {
                            sRecent = " AND " + _ListeParam_Filtre_Fiches;
                        }
                        break;
                    }

                case eSchemaTable.contact:
                    {
                        sSQL_Colonnes += "" + _LibSansSoc + "";
                        sSQL_Colonnes += "";
                        sNA_Societe_SQL = "1";
                        
                        //Restriction établissement
                        fa_Construire_SQL_Colonne_Mes_Societes(ref sNA_Societe_SQL, ref sNA_DtSel_SQL, "");
                        fa_Construire_SQL_Restriction_Mes_Societes(ref Requete_Restr_Filtre);
                        fa_Construire_SQL_Restriction_Mes_Etablissements(ref Requete_Restr_Filtre, true);
                        // Contact is the only branch that writes its own FROM and INNER JOIN,
                        // linking each contact to crmd_etablissement through id_etabRefusContact.
                        Jointures += " FROM contact ctc ";
                        Jointures += " INNER JOIN crmd_etablissement etab ON ctc.id_etabRefusContact = etab.id_entite";
                        Jointures += "";

                        claDataMeta_VB.Construire_SQL_Liste_Jointures(Convert.ToInt32(eSchemaTable.societe), "societe", _oUserInfo.Restriction_Societe.Liste_TableAliasMeta, ref Jointures);
                        claDataMeta_VB.Construire_SQL_Liste_Jointures(Convert.ToInt32(eSchemaTable.etablissement), "etablissement", _oUserInfo.Restriction_Etablis.Liste_TableAliasMeta, ref Jointures);

                        //Filtre Fiches
                        if (!string.IsNullOrWhiteSpace(_ListeParam_Filtre_Fiches))
                        {
                            sRecent = " AND " + _ListeParam_Filtre_Fiches;
                            SqlTools.addOr(ref sRecent, " AND " + _ListeParam_Filtre_Fiches);
                            SqlTools.addOr(ref sRecent, " AND " + _ListeParam_Filtre_Fiches);
                        }
                        break;
                    }

                case eSchemaTable.opport_affaire:
                    {
                        // Adds the memo title column for opportunity rows, again using the
                        // DataColumn name.
                        sSQL_Colonnes += ", " + p_Table_Parametrable.titreColumn;

                        fa_Construire_SQL_Colonne_Mes_Opportunites(ref sNA_Societe_SQL, ref sNA_DtSel_SQL, "opport");
                        fa_Construire_SQL_Colonne_Mes_Societes(ref sNA_Societe_SQL, ref sNA_DtSel_SQL, "");
                        fa_Construire_SQL_Restriction_Mes_Opportunites(ref Requete_Restr_Filtre);
                        fa_Construire_SQL_Restriction_Mes_Etablissements(ref Requete_Restr_Filtre, true);
                        Jointures += "";
                        Jointures += "";
                        Jointures += "";

                        // This is the only call that passes a copy of the alias list made with
                        // ToList, not the list itself.
                        claDataMeta_VB.Construire_SQL_Liste_Jointures(Convert.ToInt32(eSchemaTable.societe), "societe", _oUserInfo.Restriction_Societe.Liste_TableAliasMeta.ToList(), ref Jointures);
                        claDataMeta_VB.Construire_SQL_Liste_Jointures(Convert.ToInt32(eSchemaTable.etablissement), "etablissement", _oUserInfo.Restriction_Etablis.Liste_TableAliasMeta, ref Jointures);

                        //Filtre Fiches
                        if (!string.IsNullOrWhiteSpace(_ListeParam_Filtre_Fiches))
                        {
                            sRecent = " AND " + _ListeParam_Filtre_Fiches;
                            SqlTools.addOr(ref sRecent, " AND " + _ListeParam_Filtre_Fiches);
                        }
                        break;
                    }
                case eSchemaTable.devq_devis:
                    {
                        sSQL_Colonnes += "" + _LibSansSoc + "";
                        sSQL_Colonnes += "";
                        fa_Construire_SQL_Colonne_Mes_Opportunites(ref sNA_Societe_SQL, ref sNA_DtSel_SQL, "opport");
                        fa_Construire_SQL_Colonne_Mes_Societes(ref sNA_Societe_SQL, ref sNA_DtSel_SQL, "");
                        fa_Construire_SQL_Restriction_Mes_Societes(ref Requete_Restr_Filtre);
                        fa_Construire_SQL_Restriction_Mes_Opportunites(ref Requete_Restr_Filtre);
                        Jointures += "";
                        Jointures += "";

                        claDataMeta_VB.Construire_SQL_Liste_Jointures(Convert.ToInt32(eSchemaTable.societe), "societe", _oUserInfo.Restriction_Societe.Liste_TableAliasMeta, ref Jointures);

                        //Filtre Fiches
                        if (!string.IsNullOrWhiteSpace(_ListeParam_Filtre_Fiches))
                        {
                            sRecent = " AND " + _ListeParam_Filtre_Fiches;
                            SqlTools.addOr(ref sRecent, " AND " + _ListeParam_Filtre_Fiches);
                        }
                        break;
                    }

                case eSchemaTable.dmde_achat:
                    {
                        sSQL_Colonnes += "" + _LibSansSoc + "";
                        sSQL_Colonnes += "";
                        fa_Construire_SQL_Colonne_Mes_Opportunites(ref sNA_Societe_SQL, ref sNA_DtSel_SQL, "opport");
                        fa_Construire_SQL_Colonne_Mes_Societes(ref sNA_Societe_SQL, ref sNA_DtSel_SQL, "");
                        fa_Construire_SQL_Restriction_Mes_Societes(ref Requete_Restr_Filtre);
                        fa_Construire_SQL_Restriction_Mes_Opportunites(ref Requete_Restr_Filtre);
                        Jointures += "";
                        Jointures += "";

                        claDataMeta_VB.Construire_SQL_Liste_Jointures(Convert.ToInt32(eSchemaTable.societe), "societe", _oUserInfo.Restriction_Societe.Liste_TableAliasMeta, ref Jointures);

                        //Filtre Fiches
                        if (!string.IsNullOrWhiteSpace(_ListeParam_Filtre_Fiches))
                        {
                            sRecent = " AND " + _ListeParam_Filtre_Fiches;
                            SqlTools.addOr(ref sRecent, " AND " + _ListeParam_Filtre_Fiches);
                        }
                        break;
                    }

                // Tables outside the listed cases get only a constant literal column: no
                // restriction, no joins and no fiche filter.
                default:
                    {
                        sSQL_Colonnes = " ''";

                        break;
                    }
            }

            // Joins the default and memo columns, the table-specific columns and the company
            // column SQL that the helpers produced, in that order.
            SQL_Requete = SQL_Requete + sSQL_Colonnes + "" + sNA_Societe_SQL;

            // The fiche filter is appended to the join text with addAnd, not to the WHERE
            // restriction built below.
            if (!string.IsNullOrWhiteSpace(sRecent))
                SqlTools.addAnd(ref Jointures, sRecent);

            // Passes the select list and the date column SQL, both by ref, to the recent/new
            // helper under alias mm.
            fa_Construire_SQL_Recent_Nouveau(ref SQL_Requete, ref sNA_DtSel_SQL, "mm");
            SQL_Requete += string.Format("", _oUserInfo.Id_User, _oUserInfo.Id_User);
            SQL_Requete += "";
            Jointures += "";

            if (_dt_Champs.FieldChecked("") || _dt_Champs.FieldChecked(""))
            {
                SQL_Requete += "";
                Jointures += "";
            }

            if (_dt_Champs.FieldChecked(""))
            {
                SQL_Requete += "";
                Jointures += "";
            }

            if (_dt_Champs.FieldChecked(""))
            {
                SQL_Requete += "";
                Jointures += "";
            }

            // Limits rows to the current environment and to memos attached to this branch's table;
            // for a table id of 3 it ends in "mm.id_table = 3".
            String Restriction_SQL = "" + _Id_env.ToString() + " AND mm." + p_Table_Parametrable.id_tableColumn.ColumnName + " = " + iIdTable.ToString();
            Restriction_SQL += "";

            // Only a positive id narrows the list to one memo; the default of -1 keeps every memo
            // of the table.
            if (_ListeParam_Id_Memo > 0)
                Restriction_SQL += "AND " + "mm." + p_Table_Parametrable.id_memoColumn.ColumnName + " = " + _ListeParam_Id_Memo + "";

            if (!string.IsNullOrWhiteSpace(Requete_Restr_Filtre))
                SqlTools.addAnd(ref Restriction_SQL, Requete_Restr_Filtre);

            // _ListeParam_Filtre comes from the base class and is added to every branch.
            SqlTools.addAnd(ref Restriction_SQL, _ListeParam_Filtre);

            //Suppression de la virgule si aucun champ ajouté
            SQL_Requete = SQL_Requete.TrimEnd(new[] { ' ', ',' });

            // The count form ignores the column list, so column building affects only the Fill and
            // other forms.
            if (p_Demande_Requete == eDemandeRequeteSQL.Count)
            {
                sSQL_Result = "SELECT COUNT(*) FROM ";
                sSQL_Result += Jointures;

                sSQL_Result += " WHERE " + Restriction_SQL;
            }
            else
            {
                sSQL_Result = "SELECT " + SQL_Requete + "" + " FROM ";

                sSQL_Result += Jointures;

                sSQL_Result += " WHERE " + Restriction_SQL;
            }
            return sSQL_Result;
        }

        /// <summary>Les mémos actifs d'une fiche (de la table du mémo) créés jusqu'à une date, les plus récents d'abord.</summary>
        public void Fill_Liste_Memo(dsMemo1 ds, int p_id_cle_table, DateTime p_date_max)
        {
            // Resets the result state, then passes the query and its three typed parameters to
            // fa_Remplir under the name "Fill_Liste_Memo". _Id_Table is cast to short to match its
            // Smallint type.
            f_Raz_Result();
            fa_Remplir(ds, "Fill_Liste_Memo",
                "SELECT id_memo, titre, memo, id_categorie_memo, date_creation, date_modif, id_user_creation FROM crmd_memo"
                + " WHERE id_table = @id_table AND id_cle_table = @id_cle_table AND annule = 0 AND date_creation <= @date_max ORDER BY date_creation DESC",
                "crmd_memo",
                ("@id_table", eDataType.Smallint, (short)_Id_Table), ("@id_cle_table", eDataType.Integer, p_id_cle_table),
                ("@date_max", eDataType.Date, p_date_max));
        }

        /// <summary>Un mémo avec les libellés de sa catégorie et de ses auteurs (bulle d'aide).</summary>
        public bool Fill_Detail_Memo_ToolTip(ReflexClient.Common.Datasets_dérivés.dsMemo2 ds, int p_id_memo)
        {
            // Returns fa_Remplir_Detail's result and passes the id twice: as text and as the typed
            // @id_memo parameter. The LEFT JOINs keep the memo when its category or a user is
            // missing, and ISNULL makes a missing first name give "nom " instead of a null label.
            f_Raz_Result();
            return fa_Remplir_Detail(ds, "Fill_Detail_Memo_ToolTip", p_id_memo.ToString(),
                "SELECT m.*, cat.lib_categorie_memo, uc.nom + ' ' + ISNULL(uc.prenom, '') AS lib_user_creation, um.nom + ' ' + ISNULL(um.prenom, '') AS lib_user_modif"
                + " FROM crmd_memo m LEFT JOIN crmp_categorie_mem cat ON cat.id_categorie_memo = m.id_categorie_memo"
                + " LEFT JOIN crmp_user uc ON uc.id_user = m.id_user_creation LEFT JOIN crmp_user um ON um.id_user = m.id_user_modif"
                + " WHERE m.id_memo = @id_memo", "crmd_memo", ("@id_memo", eDataType.Integer, p_id_memo));
        }
    }
}
