/*
 * Loads and saves document rows (crmd_xmldoc) and their share rows (crmd_xmldoc_part), limited to
 * the environment and user from the base class and to the domain and sub-domain kept in this
 * class's fields. The constructors build long-lived adapters that read a single document or part
 * by id. The Update methods then write the same typed dsXmldoc0 tables back through those
 * adapters. The list methods instead build a fresh fill adapter on each call, with SQL assembled
 * from the current environment, user, domain and sub-domain. Most methods first call f_Raz_Result,
 * then report a failure through f_Catch_Error and return false, or through f_Throw_Error.
 */
using System;
using System.Collections.Generic;
using System.Data;

using CalreVo.Kernel;
using CalreVo.Data;

using ReflexClient.Common;

namespace ReflexClient.DataLayer
{
    public partial class claDataXmldoc : claDataEntity
    {
        /// <summary>
        /// Domain used as a filter by every list and lookup query. It is Normal unless the
        /// five-argument constructor supplies another value.
        /// </summary>
        private eDomaineDoc m_eDomaine;
        /// <summary>
        /// Sub-domain used as a filter next to m_eDomaine. It stays 0 unless the five-argument
        /// constructor passes a non-zero value.
        /// </summary>
        private byte m_Id_Sous_Domaine;

        // [These Adapters are used by the Business layer to update data]
        private claDataAdapter m_oAdapterXmldoc;
        /// <summary>
        /// Reads one crmd_xmldoc_part row by id_xmldoc_part and writes rows matched on that same
        /// key. It has no niveau_part column, unlike m_oAdapterNiveauPart.
        /// </summary>
        private claDataAdapter m_oAdapterXmldocPart;

        /// <summary>
        /// Writes only serial_data, version_data and date_maj_data on existing crmd_xmldoc rows. It
        /// is built only by the five-argument constructor, so Update_Serial_Data needs an instance
        /// created that way.
        /// </summary>
        private claDataAdapter m_oAdapterSerialData;

        // (dsXmldoc0)
        private claDataAdapter m_oAdapterNiveauPart;

        #region [Constructors]
        //[ *** CONSTRUCTORS *** ]
        public claDataXmldoc(byte p_Id_env, claUserInfo p_UserInfo, claDataBaseReflex p_Base)
            : base(p_Id_env, p_UserInfo, p_Base, eSchemaTable.crmd_xmldoc)
        {
            m_eDomaine = eDomaineDoc.Normal;
            m_Id_Sous_Domaine = 0;

            // The three-argument constructor builds only the document and single-part adapters.
            // m_oAdapterSerialData and m_oAdapterNiveauPart stay unassigned, and the methods that
            // use them need the five-argument constructor.
            f_Init_Adapter_Xmldoc();
            f_Init_Adapter_Xmldoc_Part();
        }
        public claDataXmldoc(byte p_Id_env, claUserInfo p_UserInfo, claDataBaseReflex p_Base, eDomaineDoc p_Id_Domaine, byte p_Id_Sous_Domaine)
            : base(p_Id_env, p_UserInfo, p_Base, eSchemaTable.crmd_xmldoc)
        {
            m_eDomaine = p_Id_Domaine;

            // Skipping the assignment for 0 gives the same result as assigning it, because the
            // field already defaults to 0. For example, passing 0 or 3 leaves the field at 0 or 3.
            if (p_Id_Sous_Domaine != 0)
            {
                m_Id_Sous_Domaine = p_Id_Sous_Domaine;
            }

            // The serial-data and per-document part adapters are assigned only here. Both
            // Fill_Detail_Xmldoc_et_Liste_part and the two Update methods that use them depend on
            // this constructor.
            f_Init_Adapter_Xmldoc();
            f_Init_Adapter_Serial_Data();
            f_Init_Adapter_Xmldoc_Part();
            f_Init_Adapter_Niveau_Part();
        }
        private void f_Init_Adapter_Xmldoc()
        {
            // Cette méthode est appelée uniquement dans le constructeur
            dsXmldoc0.crmd_xmldocDataTable ocrmd_xmldocDataTable = new dsXmldoc0.crmd_xmldocDataTable();

            m_oAdapterXmldoc = _oDataObjectProvider.NewDataAdapter();
            // The mapping uses the typed table's name, so Fill and Update work on the crmd_xmldoc
            // table inside a dsXmldoc0.
            m_oAdapterXmldoc.AddTableMappings(ocrmd_xmldocDataTable.TableName);
            m_oAdapterXmldoc.SelectText = "SELECT * FROM crmd_xmldoc WHERE (id_xmldoc = @nid_xmldoc)";

            // The key, environment, domain, sub-domain, creator, creation date and date_visibilite
            // columns are registered through AddInsertParameter. The other columns go through
            // AddWriteParameter.
            m_oAdapterXmldoc.AddInsertParameter(ocrmd_xmldocDataTable.id_xmldocColumn, false);
            m_oAdapterXmldoc.AddInsertParameter(ocrmd_xmldocDataTable.id_envColumn, false);
            m_oAdapterXmldoc.AddInsertParameter(ocrmd_xmldocDataTable.id_domaineColumn, false);
            m_oAdapterXmldoc.AddInsertParameter(ocrmd_xmldocDataTable.id_sous_domaineColumn, false);

            m_oAdapterXmldoc.AddInsertParameter(ocrmd_xmldocDataTable.id_user_creationColumn, false);
            m_oAdapterXmldoc.AddInsertParameter(ocrmd_xmldocDataTable.date_creationColumn, false);

            m_oAdapterXmldoc.AddWriteParameter(ocrmd_xmldocDataTable.visibiliteColumn, false);
            m_oAdapterXmldoc.AddWriteParameter(ocrmd_xmldocDataTable.id_user_propColumn, false);

            // date_visibilite is registered as an insert column here, while
            // Update_Date_Visibilite_Liste_Xmldoc changes it with its own UPDATE statement.
            m_oAdapterXmldoc.AddInsertParameter(ocrmd_xmldocDataTable.date_visibiliteColumn, false);

            m_oAdapterXmldoc.AddWriteParameter(ocrmd_xmldocDataTable.lib_xmldocColumn, false);

            m_oAdapterXmldoc.AddWriteParameter(ocrmd_xmldocDataTable.id_user_modifColumn, false);
            m_oAdapterXmldoc.AddWriteParameter(ocrmd_xmldocDataTable.date_modifColumn, false);

            m_oAdapterXmldoc.AddWriteParameter(ocrmd_xmldocDataTable.version_dataColumn, false);
            m_oAdapterXmldoc.AddWriteParameter(ocrmd_xmldocDataTable.date_maj_dataColumn, false);
            m_oAdapterXmldoc.AddWriteParameter(ocrmd_xmldocDataTable.annuleColumn, false);

            m_oAdapterXmldoc.AddWriteParameter(ocrmd_xmldocDataTable.niveau_partColumn, false);
            m_oAdapterXmldoc.AddWriteParameter(ocrmd_xmldocDataTable.serial_dataColumn , false);

            m_oAdapterXmldoc.AddWriteParameter(ocrmd_xmldocDataTable.serialColumn, false);
            m_oAdapterXmldoc.AddWriteParameter(ocrmd_xmldocDataTable.versionColumn, false);

            // Binds @nid_xmldoc in SelectText to an integer. Fill_Detail_Xmldoc and
            // Fill_Detail_Xmldoc_et_Liste_part set its value before each fill.
            m_oAdapterXmldoc.AddSelectParameter("@nid_xmldoc", "id_xmldoc", eDataType.Integer, false);

            m_oAdapterXmldoc.AddWriteParameter(ocrmd_xmldocDataTable.favoriColumn, false);
            m_oAdapterXmldoc.AddWriteParameter(ocrmd_xmldocDataTable.date_consultationColumn, false);



            // Written rows are matched on id_xmldoc. This where parameter has to be in place
            // before BuildWriteCommands generates the commands.
            m_oAdapterXmldoc.AddWhereParameter(ocrmd_xmldocDataTable.id_xmldocColumn, false);
            m_oAdapterXmldoc.BuildWriteCommands();
        }
        /// <summary>
        /// Configures the adapter that reads and writes a single share row. Fill_Detail_Xmldoc_part
        /// and Update_Detail_xmldoc_part use it.
        /// </summary>
        private void f_Init_Adapter_Xmldoc_Part()
        {
            dsXmldoc0.crmd_xmldoc_partDataTable ocrmd_xmldoc_partDataTable = new dsXmldoc0.crmd_xmldoc_partDataTable();

            m_oAdapterXmldocPart = _oDataObjectProvider.NewDataAdapter();
            m_oAdapterXmldocPart.AddTableMappings(ocrmd_xmldoc_partDataTable.TableName);
            m_oAdapterXmldocPart.SelectText = "SELECT * FROM crmd_xmldoc_part WHERE (id_xmldoc_part = @id_xmldoc_part)";

            m_oAdapterXmldocPart.AddInsertParameter(ocrmd_xmldoc_partDataTable.id_xmldoc_partColumn, false);
            m_oAdapterXmldocPart.AddInsertParameter(ocrmd_xmldoc_partDataTable.id_xmldocColumn, false);
            m_oAdapterXmldocPart.AddInsertParameter(ocrmd_xmldoc_partDataTable.id_tableColumn, false);
            m_oAdapterXmldocPart.AddInsertParameter(ocrmd_xmldoc_partDataTable.id_enregColumn, false);
            m_oAdapterXmldocPart.AddInsertParameter(ocrmd_xmldoc_partDataTable.id_envColumn, false);
            m_oAdapterXmldocPart.AddWriteParameter(ocrmd_xmldoc_partDataTable.annuleColumn, false);

            // Binds the @id_xmldoc_part placeholder in SelectText from the id_xmldoc_part column.
            // Fill_Detail_Xmldoc_part sets its value before filling.
            m_oAdapterXmldocPart.AddSelectParameter(ocrmd_xmldoc_partDataTable.id_xmldoc_partColumn, false);

            m_oAdapterXmldocPart.AddWhereParameter(ocrmd_xmldoc_partDataTable.id_xmldoc_partColumn, false);
            m_oAdapterXmldocPart.BuildWriteCommands();
        }

        /// <summary>
        /// Parts (partages) d'un document : lues par document, avec leur niveau de partage
        /// </summary>
        private void f_Init_Adapter_Niveau_Part()
        {
            // This adapter maps to the same crmd_xmldoc_part table as m_oAdapterXmldocPart but
            // selects by id_xmldoc, so it loads every share of one document.
            dsXmldoc0.crmd_xmldoc_partDataTable ocrmd_xmldoc_partDataTable = new dsXmldoc0.crmd_xmldoc_partDataTable();

            m_oAdapterNiveauPart = _oDataObjectProvider.NewDataAdapter();
            m_oAdapterNiveauPart.AddTableMappings(ocrmd_xmldoc_partDataTable.TableName);
            m_oAdapterNiveauPart.SelectText = "SELECT * FROM crmd_xmldoc_part WHERE (id_xmldoc = @nid_xmldoc)";
            m_oAdapterNiveauPart.AddSelectParameter("@nid_xmldoc", "id_xmldoc", eDataType.Integer, false);

            m_oAdapterNiveauPart.AddInsertParameter(ocrmd_xmldoc_partDataTable.id_xmldoc_partColumn, false);
            m_oAdapterNiveauPart.AddInsertParameter(ocrmd_xmldoc_partDataTable.id_xmldocColumn, false);
            m_oAdapterNiveauPart.AddInsertParameter(ocrmd_xmldoc_partDataTable.id_tableColumn, false);
            m_oAdapterNiveauPart.AddInsertParameter(ocrmd_xmldoc_partDataTable.id_enregColumn, false);
            m_oAdapterNiveauPart.AddInsertParameter(ocrmd_xmldoc_partDataTable.id_envColumn, false);
            m_oAdapterNiveauPart.AddWriteParameter(ocrmd_xmldoc_partDataTable.annuleColumn, false);
            // niveau_part is written here but is absent from m_oAdapterXmldocPart. Share levels
            // are therefore saved only through Update_Detail_xmldoc_et_Liste_part.
            m_oAdapterNiveauPart.AddWriteParameter(ocrmd_xmldoc_partDataTable.niveau_partColumn, false);

            // Reads go by document, but writes are still matched row by row on id_xmldoc_part.
            m_oAdapterNiveauPart.AddWhereParameter(ocrmd_xmldoc_partDataTable.id_xmldoc_partColumn, false);
            m_oAdapterNiveauPart.BuildWriteCommands();
        }

        private void f_Init_Adapter_Serial_Data()
        {
            dsXmldoc0.crmd_xmldocDataTable ocrmd_xmldocDataTable = new dsXmldoc0.crmd_xmldocDataTable();

            m_oAdapterSerialData = _oDataObjectProvider.NewDataAdapter();
            m_oAdapterSerialData.AddTableMappings(ocrmd_xmldocDataTable.TableName);
            // The SELECT returns only the key and the three serial-data columns, the same set this
            // adapter updates.
            m_oAdapterSerialData.SelectText = "SELECT id_xmldoc,serial_data,version_data,date_maj_data FROM crmd_xmldoc";

            // Only update parameters are registered, so this adapter writes changes to existing
            // rows and builds no insert command.
            m_oAdapterSerialData.AddUpdateParameter(ocrmd_xmldocDataTable.serial_dataColumn, false);
            m_oAdapterSerialData.AddUpdateParameter(ocrmd_xmldocDataTable.version_dataColumn, false);
            m_oAdapterSerialData.AddUpdateParameter(ocrmd_xmldocDataTable.date_maj_dataColumn, false);

            m_oAdapterSerialData.AddSelectParameter(ocrmd_xmldocDataTable.id_xmldocColumn, false);

            m_oAdapterSerialData.AddWhereParameter(ocrmd_xmldocDataTable.id_xmldocColumn, false);
            m_oAdapterSerialData.BuildWriteCommands();
        }
        #endregion

        #region Fill_Methods
        /// <summary>
        /// Fills ds.dtDoc with the documents the user can see in this environment, domain and
        /// sub-domain. It is one UNION of four SELECTs: documents the user owns, documents not
        /// marked confidential, documents of other owners shared with the user directly, and
        /// documents shared with one of the user's groups.
        /// </summary>
        public void Fill_Liste_Xmldoc(dsListeDoc ds, int p_idUser = -999)
        {
            int mid_user = -1;

            // -999 means no user was given. Calling with no argument uses _Id_User, and calling
            // with 42 uses 42.
            if (p_idUser != -999)
            {
                mid_user = p_idUser;
            }
            else
            {
                mid_user = _Id_User;
            }
            claDataAdapter _oDataAdapter = _oDataObjectProvider.NewFillAdapter();

            f_Raz_Result();
            Byte mtable_user = System.Convert.ToByte(eTablePartage.eUser);
            Byte mtable_groupe = System.Convert.ToByte(eTablePartage.eGroupe);
            string mdate_min = _oDataObjectProvider.SQLvalue_DateTime(Constantes.ctDATE_MIN);
            string mdate_nouveau = _oDataObjectProvider.SQLvalue_DateTime(_Date_Nouveau);

            String mcolonnes = null;
            String mfrom = null;
            String mwhere = null;
            String mpartage = null;
            String mdate_max = null;

            // The join on id_user_modif supplies the nom and prenom of the last modifier for each
            // row.
            mfrom = " FROM crmd_xmldoc INNER JOIN users ON users.id_user=crmd_xmldoc.id_user_modif";
            mwhere = string.Format(" WHERE ((crmd_xmldoc.id_env = {0}) AND (crmd_xmldoc.annule = 0)", _Id_env);
            mwhere += string.Format(" AND (crmd_xmldoc.id_domaine = {0}) AND (crmd_xmldoc.id_sous_domaine = {1})", (byte)m_eDomaine, m_Id_Sous_Domaine);
            mwhere += ")";

            // Computes date_max for each row. If date_visibilite equals the minimum date, the
            // result is _Date_Nouveau. Otherwise it is date_modif when that is set and later than
            // date_visibilite, else date_visibilite. For example, visibility 100 and modification
            // 150 give 150, and modification 80 gives 100.
            mdate_max = ",(CASE WHEN crmd_xmldoc.date_visibilite = " + mdate_min + " THEN " + mdate_nouveau + " WHEN crmd_xmldoc.date_modif <> " + mdate_min + " AND crmd_xmldoc.date_modif > crmd_xmldoc.date_visibilite THEN crmd_xmldoc.date_modif ELSE crmd_xmldoc.date_visibilite END) AS date_max";

            mcolonnes = "SELECT crmd_xmldoc.annule,crmd_xmldoc.confidentiel,crmd_xmldoc.date_modif,";
            mcolonnes += "crmd_xmldoc.id_domaine,crmd_xmldoc.id_enreg,crmd_xmldoc.id_env,crmd_xmldoc.id_tag,crmd_xmldoc.id_user_modif,crmd_xmldoc.id_user_prop,crmd_xmldoc.id_xmldoc AS id_doc,crmd_xmldoc.lib_xmldoc,crmd_xmldoc.version,crmd_xmldoc.visibilite";
            mcolonnes += ",users.nom,users.prenom";

            // This template is used for both shared branches. part_user comes from the share row's
            // niveau_part rather than the document's. Documents owned by the user are excluded, as
            // are cancelled shares.
            mpartage = " UNION " + mcolonnes + ",crmd_xmldoc_part.niveau_part AS part_user";
            mpartage += ",crmd_xmldoc.date_visibilite";
            mpartage = mpartage + mdate_max + mfrom + " INNER JOIN crmd_xmldoc_part ON crmd_xmldoc_part.id_xmldoc = crmd_xmldoc.id_xmldoc" + mwhere;
            mpartage = mpartage + " AND (crmd_xmldoc.id_user_prop <> " + mid_user.ToString();
            mpartage += ") AND (crmd_xmldoc_part.annule = 0)";

            // The owner branch reports date_visibilite directly as date_max, without the CASE.
            _oDataAdapter.SelectText = mcolonnes + ",crmd_xmldoc.niveau_part AS part_user";
            _oDataAdapter.SelectText += ",crmd_xmldoc.date_visibilite";
            _oDataAdapter.SelectText += ",crmd_xmldoc.date_visibilite AS date_max";
            _oDataAdapter.SelectText = _oDataAdapter.SelectText + mfrom + mwhere;
            _oDataAdapter.SelectText = _oDataAdapter.SelectText + " AND (crmd_xmldoc.id_user_prop = " + mid_user.ToString() + ")";

            // The non-confidential branch can return a document the user also owns. UNION drops
            // only rows that are identical in every column, so the same id_doc can appear more
            // than once when date_max or part_user differ between branches.
            _oDataAdapter.SelectText = _oDataAdapter.SelectText + " UNION " + mcolonnes + ",crmd_xmldoc.niveau_part AS part_user";
            _oDataAdapter.SelectText += ",crmd_xmldoc.date_visibilite";
            _oDataAdapter.SelectText = _oDataAdapter.SelectText + mdate_max + mfrom + mwhere;
            _oDataAdapter.SelectText += " AND (crmd_xmldoc.confidentiel = 0)";

            // Direct shares match id_table for eUser with id_enreg equal to the user id.
            _oDataAdapter.SelectText = _oDataAdapter.SelectText + mpartage + " AND crmd_xmldoc_part.id_table = " + mtable_user.ToString();
            _oDataAdapter.SelectText = _oDataAdapter.SelectText + " AND crmd_xmldoc_part.id_enreg = " + mid_user.ToString();

            // Group shares match id_table for eGroupe with id_enreg among the groups listed for
            // the user in users_groupe.
            _oDataAdapter.SelectText = _oDataAdapter.SelectText + mpartage + " AND crmd_xmldoc_part.id_table = " + mtable_groupe.ToString();
            _oDataAdapter.SelectText += " AND crmd_xmldoc_part.id_enreg IN (";
            _oDataAdapter.SelectText += "SELECT users_groupe.id_groupe FROM users_groupe";
            _oDataAdapter.SelectText = _oDataAdapter.SelectText + " WHERE users_groupe.id_user = " + mid_user.ToString();
            _oDataAdapter.SelectText += ")";
            _oDataAdapter.AddTableMappings(ds.dtDoc.TableName);

            bool checkResult;
            // A failed fill is reported through f_Throw_Error with the full assembled SQL, which
            // helps when debugging this long statement.
            if (!_oDataAdapter.Fill(ds))
            {
                checkResult = false;
            }
            else
            {
                checkResult = true;
            }

            if (!checkResult)
            {
                f_Throw_Error(_oDataAdapter.ErrorMsg, _oDataAdapter.SelectText, "Fill_Liste_Xmldoc", "");
            }
        }

        /// <summary>
        /// For every dtDoc row whose date_visibilite still holds the minimum date, the database row
        /// is stamped with the current time in seconds. The rows in ds are not changed.
        /// </summary>
        public void Update_Date_Visibilite_Liste_Xmldoc(dsListeDoc ds)
        {
            // The filter compares against the string form of ctDATE_MIN that
            // SqlTools.PrepareDateTime produces. Rows only match if dtDoc stores date_visibilite
            // in that same form.
            DataRow[] dtDocRows = ds.dtDoc.Select("date_visibilite='" + SqlTools.PrepareDateTime(Constantes.ctDATE_MIN) + "'");

            ReflexClient.Common.dsListeDoc.dtDocRow oRow;
            claDataCommand oCommand = null;

            for (int i = 0; i < dtDocRows.Length; i++)
            {
                oRow = (dsListeDoc.dtDocRow)dtDocRows[i];

                if (oCommand == null)
                {
                    //L'appel  NewDataCommand n'a t effectu que lorsqu'au moins une ligne a besoin dtre mise jour.
                    oCommand = _oDataObjectProvider.NewDataCommand();
                    // The current time is placed into the SQL text once, when the command is
                    // created, so all rows updated in one call get the same timestamp.
                    oCommand.CommandText = "UPDATE crmd_xmldoc SET date_visibilite=" + _oDataObjectProvider.SQLvalue_DateTime(DateTimeTools.NowInSeconds()) + " WHERE id_xmldoc=@id_doc";
                    oCommand.AddParameter("@id_doc", "id_doc", eDataType.Integer, false);
                }

                // The command is reused for each row; only @id_doc changes. A failure is reported
                // with that row's id.
                oCommand.set_Parameters("@id_doc", oRow.id_doc);
                if (!oCommand.ExecuteNonQuery())
                {
                    f_Throw_Error(oCommand.ErrorMsg, oCommand.CommandText, "Update_Date_Visibilite_Liste_Xmldoc", (oRow.id_doc).ToString());
                }
            }
        }

        /// <summary>
        /// Lists only the documents owned by _Id_User in the current environment, domain and
        /// sub-domain, newest visibility first. Unlike Fill_Liste_Xmldoc, it takes no user
        /// argument.
        /// </summary>
        public void Fill_Liste_Xmldoc_User(dsListeDoc ds)
        {
            claDataAdapter _oDataAdapter= _oDataObjectProvider.NewFillAdapter();

            f_Raz_Result();
            // The aliases id_doc, part_user and serialcol give the column names dtDoc expects. The
            // CASE returns 0 instead of one fixed stored date_visibilite value.
            _oDataAdapter.SelectText="SELECT " +
                "crmd_xmldoc.annule,crmd_xmldoc.confidentiel,crmd_xmldoc.date_consultation,crmd_xmldoc.date_modif,crmd_xmldoc.date_creation," +
                "(CASE WHEN crmd_xmldoc.date_visibilite=-62135596800 THEN Cast(0 AS bigint) ELSE crmd_xmldoc.date_visibilite  END) AS date_visibilite" +
                ",crmd_xmldoc.favori,crmd_xmldoc.id_domaine,crmd_xmldoc.id_enreg,crmd_xmldoc.id_env," +
                " crmd_xmldoc.id_user_modif,crmd_xmldoc.id_user_prop,crmd_xmldoc.id_browser,crmd_xmldoc.lib_xmldoc," +
                " crmd_xmldoc.version,crmd_xmldoc.visibilite,crmd_xmldoc.id_user_creation, " +
                " crmd_xmldoc.niveau_part AS part_user,crmd_xmldoc.serial AS serialcol" +
                ",users.nom,users.prenom,crmd_xmldoc.id_xmldoc AS ";
            _oDataAdapter.SelectText += "id_doc";
            _oDataAdapter.SelectText += " FROM crmd_xmldoc INNER JOIN users ON users.id_user=crmd_xmldoc.id_user_modif";
            _oDataAdapter.SelectText += string.Format(" WHERE (crmd_xmldoc.id_env = {0}) AND (crmd_xmldoc.annule = 0)", _Id_env);
            _oDataAdapter.SelectText += string.Format(" AND (crmd_xmldoc.id_domaine = {0}) AND (crmd_xmldoc.id_sous_domaine = {1})", (byte)m_eDomaine, m_Id_Sous_Domaine);
            _oDataAdapter.SelectText += string.Format(" AND (crmd_xmldoc.id_user_prop = {0})", _Id_User);
            _oDataAdapter.SelectText += " ORDER BY crmd_xmldoc.date_visibilite DESC";
            
            _oDataAdapter.AddTableMappings(ds.dtDoc.TableName);
            if (!_oDataAdapter.Fill(ds))
            {
                f_Throw_Error(_oDataAdapter.ErrorMsg,_oDataAdapter.SelectText ,"Fill_Liste_Xmldoc_User","");
            }                 
		}
		
		//------------------------------------------------------------------------------------------------------
		// - Fill_Detail_Xmldoc_et_Liste_part()
		//------------------------------------------------------------------------------------------------------
		public Boolean Fill_Detail_Xmldoc_et_Liste_part(ReflexClient.Common.dsXmldoc0 ds, int p_id_Xmldoc)
		{
			// Loads the document row, then all of its share rows, into the same dsXmldoc0.
			// Update_Detail_xmldoc_et_Liste_part writes them back through the same two adapters.
			f_Raz_Result();
            m_oAdapterXmldoc.set_SelectParameters("@nid_xmldoc", p_id_Xmldoc);
            if (!m_oAdapterXmldoc.Fill(ds))
			{
                f_Catch_Error(m_oAdapterXmldoc.ErrorMsg, m_oAdapterXmldoc.SelectText, "Fill_Detail_Xmldoc_et_Liste_part", p_id_Xmldoc.ToString());
				return false;
			}
			// m_oAdapterNiveauPart is set only by the five-argument constructor. A failed fill at
			// this step is reported through f_Throw_Error, not through the return value.
			m_oAdapterNiveauPart.set_SelectParameters("@nid_xmldoc", p_id_Xmldoc);
			if (!m_oAdapterNiveauPart.Fill(ds))
			{
                f_Throw_Error(m_oAdapterNiveauPart.ErrorMsg, m_oAdapterNiveauPart.SelectText, "Fill_Detail_Xmldoc_et_Liste_part::Niveau_part", p_id_Xmldoc.ToString());
			}
			return true;
		}
		
		/// <summary>
		/// Loads the documents and their share rows for a list of ids, restricted to the current
		/// environment. It returns false as soon as either fill fails.
		/// </summary>
		public Boolean Fill_List_Detail_Xmldoc_et_Liste_part(ReflexClient.Common.dsXmldoc0 ds, List<int> p_list_id_Xmldoc)
		{
			f_Raz_Result();
			// A single IN-clause string is built once and reused by both queries, so the documents
			// and the share rows cover the same id set.
			String mSelect = SqlTools.ConvertListIdToInClause(p_list_id_Xmldoc);
			claDataAdapter _oDataAdapter= _oDataObjectProvider.NewFillAdapter();
            _oDataAdapter.SelectText = "SELECT * FROM crmd_xmldoc where (id_env=" + _Id_env + " and id_xmldoc IN ( " + mSelect + "))";
			_oDataAdapter.AddTableMappings(ds.crmd_xmldoc.TableName);
			if (!_oDataAdapter.Fill(ds))
			{
                f_Catch_Error(_oDataAdapter.ErrorMsg, _oDataAdapter.SelectText, "Fill_List_Detail_Xmldoc_et_Liste_part", mSelect);
				return false;
			}
			claDataAdapter _oDataAdapter1= _oDataObjectProvider.NewFillAdapter();
            _oDataAdapter1.SelectText = "SELECT * FROM crmd_xmldoc_part where (id_env=" + _Id_env + " and id_xmldoc IN ( " + mSelect + "))";
			_oDataAdapter1.AddTableMappings(ds.crmd_xmldoc_part.TableName);
			if (!_oDataAdapter1.Fill(ds))
			{
                f_Catch_Error(_oDataAdapter1.ErrorMsg, _oDataAdapter1.SelectText, "Fill_List_Detail_Xmldoc_et_Liste_part", mSelect);
				return false;
			}
			return true;
		}
		
		//------------------------------------------------------------------------------------------------------
		// - Fill_Detail_Xmldoc()
		//------------------------------------------------------------------------------------------------------
		public Boolean Fill_Detail_Xmldoc(ReflexClient.Common.dsXmldoc0 ds, int p_id_Xmldoc)
		{
			f_Raz_Result();
            m_oAdapterXmldoc.set_SelectParameters("@nid_xmldoc", p_id_Xmldoc);
            if (!m_oAdapterXmldoc.Fill(ds))
			{
                f_Catch_Error(m_oAdapterXmldoc.ErrorMsg, m_oAdapterXmldoc.SelectText, "Fill_Detail_Xmldoc", p_id_Xmldoc.ToString());
				return false;
			}
			
			return true;
		}
		
		/// <summary>
		/// Saves document rows first, then share rows. If the document update fails, no share rows
		/// are written.
		/// </summary>
		public Boolean Update_Detail_xmldoc_et_Liste_part(ReflexClient.Common.dsXmldoc0 ds)
		{
			f_Raz_Result();
			
			if (m_oAdapterXmldoc.Update(ds))
			{
			}
			else
			{
                // The error detail reads ds.crmd_xmldoc[0], so a failure here expects at least one
                // document row in the dataset.
                f_Catch_Error(m_oAdapterXmldoc.ErrorMsg, "", "Update_Detail_xmldoc_et_Liste_part", ds.crmd_xmldoc[0].id_xmldoc.ToString());
				return false;
			}
			
			
			// Share rows are written through m_oAdapterNiveauPart, which also saves niveau_part
			// and exists only with the five-argument constructor.
			if (m_oAdapterNiveauPart.Update(ds))
			{
			}
			else
			{
                f_Catch_Error(m_oAdapterNiveauPart.ErrorMsg, "", "Update_Detail_xmldoc_et_Liste_part", ds.crmd_xmldoc[0].id_xmldoc.ToString());
				return false;
			}
			
			return true;
		}
		
		/// <summary>
		/// Saves only the crmd_xmldoc table through m_oAdapterXmldoc and leaves share rows
		/// untouched.
		/// </summary>
		public Boolean Update_Detail_xmldoc(ReflexClient.Common.dsXmldoc0 ds)
		{
			f_Raz_Result();
			if (m_oAdapterXmldoc.Update(ds))
			{
			}
			else
			{
                f_Catch_Error(m_oAdapterXmldoc.ErrorMsg, "", "Update_Detail_xmldoc", ds.crmd_xmldoc[0].id_xmldoc.ToString());
				return false;
			}
			
			return true;
		}

        /// <summary>
        /// Writes the serial_data, version_data and date_maj_data of changed crmd_xmldoc rows,
        /// matched on id_xmldoc. Other columns are not written.
        /// </summary>
        public Boolean Update_Serial_Data(ReflexClient.Common.dsXmldoc0 ds)
        {
            f_Raz_Result();
            if ((m_oAdapterSerialData.Update(ds)))
            {
            }
            else
            {
                f_Catch_Error(m_oAdapterSerialData.ErrorMsg, "", "Update_Serial_Data", ds.crmd_xmldoc[0].id_xmldoc.ToString());
                return false;
            }
            return true;
        }

		/// <summary>
		/// Loads one share row by its own id into ds.crmd_xmldoc_part.
		/// </summary>
		public Boolean Fill_Detail_Xmldoc_part(ReflexClient.Common.dsXmldoc0 ds, int p_id_Xmldoc_part)
		{
			f_Raz_Result();
            m_oAdapterXmldocPart.set_SelectParameters("@id_xmldoc_part", p_id_Xmldoc_part);
            if (m_oAdapterXmldocPart.Fill(ds))
			{
			}
			else
			{
                f_Catch_Error(m_oAdapterXmldocPart.ErrorMsg, m_oAdapterXmldocPart.SelectText, "Fill_Detail_Xmldoc_part", p_id_Xmldoc_part.ToString());
				return false;
			}
			
			return true;
		}
		
		public Boolean Update_Detail_xmldoc_part(ReflexClient.Common.dsXmldoc0 ds)
		{
			f_Raz_Result();
			if (m_oAdapterXmldocPart.Update(ds))
			{
			}
			else
			{
                // The error detail reads the parent id_xmldoc from the first share row, so a
                // failure expects that table to hold at least one row.
                f_Catch_Error(m_oAdapterXmldocPart.ErrorMsg, "", "Update_Detail_xmldoc_part", ds.crmd_xmldoc_part[0].id_xmldoc.ToString());
				return false;
			}
			
			return true;
		}
		
		/// <summary>
		/// Deletes the share row outright rather than setting its annule flag. List queries
		/// elsewhere filter on annule = 0.
		/// </summary>
		public bool Remove_Xmldoc_Part(int p_id_Xmldoc_Part)
		{	
			//Renvoit un booleen en indiquant la reussite de la suppression
			f_Raz_Result();
			claDataCommand _oDataCommand = _oDataObjectProvider.NewDataCommand();
			
			_oDataCommand.CommandText = "delete from crmd_xmldoc_part where id_xmldoc_part=" + p_id_Xmldoc_Part.ToString();
			if (!_oDataCommand.ExecuteNonQuery())
			{
                f_Catch_Error(_oDataCommand.ErrorMsg, _oDataCommand.CommandText, "Remove_Xmldoc_Part", p_id_Xmldoc_Part.ToString());
				return false;
			}
			
			return true ;
		}
		
		/// <summary>
		/// Returns, as text, the largest id_xmldoc among share rows for the given table kind and
		/// record, or an empty string if none is found. For example, shares on documents 3 and 9
		/// give "9".
		/// </summary>
		public string Find_First_Partage(eTablePartage p_enum_table, int p_id_enreg)
		{
			Byte mtable_partage=0;
			f_Raz_Result();
			
			mtable_partage=System.Convert.ToByte(p_enum_table);
			claDataCommand _oDataCommand = _oDataObjectProvider.NewDataCommand();
			
			// The enum is converted to its byte value to match id_table. This query does not
			// filter on annule or environment.
			_oDataCommand.CommandText = "select Max(id_xmldoc) from crmd_xmldoc_part where(id_table="+mtable_partage.ToString()+
                " and id_enreg=" + p_id_enreg.ToString()+")";
			if (!_oDataCommand.ExecuteScalar())
			{
				f_Throw_Error(_oDataCommand.ErrorMsg,_oDataCommand.CommandText,"Find_First_Partage","");
				return string.Empty;
			}

            // NotFound covers both no matching row and a NULL MAX, giving an empty string instead
            // of calling ToString on the result.
            return _oDataCommand.NotFound ? string.Empty : _oDataCommand.Result.ToString();
		}

        #endregion

        /// <summary>
        /// Id du document actif du domaine qui porte ce nom (casse ignorée) parmi ceux de l'utilisateur, ou de
        /// tous les utilisateurs ; 0 si aucun.
        /// </summary>
        public bool GetId_ByLibelle(string p_lib_xmldoc, bool p_Tous_Utilisateurs)
        {
            // The lookup is parameterised and compares names case-insensitively with UPPER. ORDER
            // BY id_xmldoc with TOP 1 picks the lowest id when names repeat, so two documents
            // named alike with ids 5 and 12 give 5. When p_Tous_Utilisateurs is true, the owner
            // clause is left out even though @id_user is still passed.
            return fa_Lire_Id("GetId_ByLibelle", p_lib_xmldoc,
                "SELECT TOP 1 id_xmldoc FROM crmd_xmldoc WHERE id_env = @id_env AND id_domaine = @id_domaine AND id_sous_domaine = @id_sous_domaine"
                + " AND annule = 0 AND UPPER(lib_xmldoc) = UPPER(@lib_xmldoc)" + (p_Tous_Utilisateurs ? "" : " AND id_user_prop = @id_user") + " ORDER BY id_xmldoc",
                ("@id_env", eDataType.Tinyint, _Id_env), ("@id_domaine", eDataType.Tinyint, (byte)m_eDomaine),
                ("@id_sous_domaine", eDataType.Tinyint, m_Id_Sous_Domaine), ("@lib_xmldoc", eDataType.String, p_lib_xmldoc),
                ("@id_user", eDataType.Smallint, _Id_User));
        }

        /// <summary>Tous les documents actifs du domaine, de tous les utilisateurs, avec leur contenu.</summary>
        public void Admin_Fill_Liste_Xmldoc_Complete_Domaine(DataSet ds)
        {
            // Fills a table named crmd_xmldoc with only the id, name and serial columns, ordered
            // by id and not filtered by owner.
            f_Raz_Result();
            fa_Remplir(ds, "Admin_Fill_Liste_Xmldoc_Complete_Domaine",
                "SELECT id_xmldoc, lib_xmldoc, serial FROM crmd_xmldoc WHERE id_env = @id_env AND id_domaine = @id_domaine"
                + " AND id_sous_domaine = @id_sous_domaine AND annule = 0 ORDER BY id_xmldoc", "crmd_xmldoc",
                ("@id_env", eDataType.Tinyint, _Id_env), ("@id_domaine", eDataType.Tinyint, (byte)m_eDomaine),
                ("@id_sous_domaine", eDataType.Tinyint, m_Id_Sous_Domaine));
        }
    }
}
