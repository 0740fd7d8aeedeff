/*
 * Reads ERP-side data through a connection that it either opens itself (Initialize_CRM,
 * Initialize_Cube) or borrows from another claDataBase (Initialize_Cube_From_Cnx), and Terminate
 * then closes only a connection it opened. The query methods assemble their text from fixed
 * fragments, a table name usually prefixed with _Prefixe_Tables_Temporaires, and a filter on
 * _Id_Env_Distant. They then fill a DataSet or run a scalar command through adapters and commands
 * from _oDataObjectProvider. Scalar results come back through fields (_Result_Count, _MaxDate,
 * _MinDate) rather than return values, and most methods record the query text in _LastRequest.
 * Virtual stubs supply default results for derived classes, and ControleVersionBaseERP checks a
 * dotted version string against optional bounds.
 */
using System;
using System.Collections.Generic;
using System.Data;
using CalreVo.Data;
using CalreVo.Kernel;
using ReflexClient.Common;

namespace ReflexClient.DataLayer
{
    public partial class claDataERPAbstract4 : claDataBase
    {
        /// <summary>
        /// Set once by the constructor; its decimal text is appended to the filter of every query
        /// built in this class, so each read is limited to one remote environment.
        /// </summary>
        internal byte _Id_Env_Distant;
        /// <summary>
        /// The constructor sets this to 0 and nothing in this class changes it afterwards.
        /// </summary>
        internal byte _Id_Env_ERP;
        /// <summary>
        /// Registry reader bound to the open connection; Initialize_CRM and Initialize_Cube create
        /// it, and the Registre setter can replace it.
        /// </summary>
        protected claDataRegistre _oRegistre;
        /// <summary>
        /// True only while this instance holds a connection it opened itself, so Terminate never
        /// closes a connection borrowed through Initialize_Cube_From_Cnx.
        /// </summary>
        private bool _bConnexionOuverte = false;
        /// <summary>
        /// Written by Count_NbEnr_Table; when the count query returns no row, the value from the
        /// previous call stays in place.
        /// </summary>
        internal int _Result_Count;
        /// <summary>
        /// DateTime.MinValue after Get_Max_Date_Table finds no date, so an empty table gives a
        /// maximum earlier than any real date.
        /// </summary>
        internal DateTime _MaxDate;
        /// <summary>
        /// DateTime.MaxValue after Get_Min_Date_Table finds no date, the mirror of _MaxDate's
        /// sentinel.
        /// </summary>
        internal DateTime _MinDate;
        internal bool _ParametreActif;
        /// <summary>
        /// When true, Fill_Bloc and Fill_Bloc_Date leave out the twin-table join even if the caller
        /// asks for it.
        /// </summary>
        internal bool _bSansTablesJumelles;
        internal string _Lib_Env_Distant = "";
        internal string _Cod_Societe_ERP = "";
        /// <summary>
        /// Prepended to table names before querying; Fill_Liste_Bloc adds it only for ReqNormale
        /// requests, while the other query methods always add it.
        /// </summary>
        protected string _Prefixe_Tables_Temporaires = string.Empty;
        internal string _ParametreLibelle = "";
        /// <summary>
        /// Keyed by cube type; the constructor calls Initialiser_Versions_ERP, which replaces these
        /// three dictionaries with fresh, pre-keyed ones.
        /// </summary>
        internal Dictionary<eTypeCube, string> _Version_ERP = new Dictionary<eTypeCube, string>();
        internal Dictionary<eTypeCube, string> _Version_Minimale_ERP = new Dictionary<eTypeCube, string>();
        internal Dictionary<eTypeCube, string> _Version_Maximale_ERP = new Dictionary<eTypeCube, string>();
        internal string _Raison_Sociale_ERP = "";
        /// <summary>
        /// The provider created here has no connection; Initialize_Cube_From_Cnx swaps it for one
        /// bound to the borrowed connection.
        /// </summary>
        public claDataERPAbstract4(byte p_Id_Env_Distant) { _Id_Env_Distant = p_Id_Env_Distant; _Id_Env_ERP = 0; _oDataObjectProvider = new claDataObjectProvider(); Initialiser_Versions_ERP(); }
        public claDataRegistre Registre { get { return _oRegistre; } set { _oRegistre = value; } }
        public byte Id_Env_ERP { get { return _Id_Env_ERP; } }
        public byte Id_Env_Distant { get { return _Id_Env_Distant; } }
        public string Lib_Env_Distant { get { return _Lib_Env_Distant; } }
        public int Result_Count { get { return _Result_Count; } }
        public DateTime MaxDate { get { return _MaxDate; } }
        public DateTime MinDate { get { return _MinDate; } }
        public bool ParametreActif { get { return _ParametreActif; } }
        public string ParametreLibelle { get { return _ParametreLibelle; } }
        public Dictionary<eTypeCube, string> Version_ERP { get { return _Version_ERP; } }
        public Dictionary<eTypeCube, string> Version_Minimale_ERP { get { return _Version_Minimale_ERP; } }
        public Dictionary<eTypeCube, string> Version_Maximale_ERP { get { return _Version_Maximale_ERP; } }
        public string Cod_Societe_ERP { get { return _Cod_Societe_ERP; } }
        public string Raison_Sociale_ERP { get { return _Raison_Sociale_ERP; } }
        public string Prefixe_Tables_Temporaires { get { return _Prefixe_Tables_Temporaires; } set { _Prefixe_Tables_Temporaires = value; } }
        /// <summary>
        /// Opens the connection, then reads the base id from the registry; it returns true only if
        /// both the open and the registry read succeed.
        /// </summary>
        public bool Initialize_CRM(claDataBaseInfo p_BaseInfo)
        {
            bool f_InitializeOk = false;
            kr();
            _bConnexionOuverte = false;
            // A failure here or at fb_Open returns before _bConnexionOuverte is set, so there is
            // nothing for Terminate to close.
            if (!base.fb_Initialiser_Infos_Connexion(p_BaseInfo))
            {
                return false;
            }
            if (!base.fb_Open()) { return false; }
            // Set right after the open so that the Terminate calls on the failure paths below
            // really close the connection.
            _bConnexionOuverte = true;
            _oRegistre = new claDataRegistre(_oCnx);
            if (_oRegistre.TestRegistry())
            {
                try
                {
                    // If the key read throws or its value does not convert to an int, control goes
                    // to the catch block below.
                    _oCnx.Id_Base = System.Convert.ToInt32(_oRegistre.ReadKey(c.ng("", 59625), c.ng("", 60993)));
                    f_InitializeOk = true;
                }
                catch
                {
                    // -1 marks the base id as unknown; the error is logged, the connection is
                    // closed and false is returned.
                    _oCnx.Id_Base = -1;
                    f_InitializeOk = false;
                    base.f_Catch_Error(c.ng("", 62941), "", c.ng("", 60025), "");
                    Terminate();
                }
            }
            else
            {
                // The registry test failed: the error is logged and the connection is closed
                // before returning false.
                base.f_Catch_Error(c.ng("", 63561), "", c.ng("", 60025), "");
                Terminate();
                return false;
            }
            return f_InitializeOk;
        }
        /// <summary>
        /// Same open sequence as Initialize_CRM without the registry read; the base id is always
        /// forced to -1.
        /// </summary>
        public virtual bool Initialize_Cube(claDataBaseInfo p_BaseInfo)
        {
            kr();
            _bConnexionOuverte = false;
            if (!base.fb_Initialiser_Infos_Connexion(p_BaseInfo))
            {
                return false;
            }
            if (!base.fb_Open()) { return false; }
            _bConnexionOuverte = true;
            _oRegistre = new claDataRegistre(_oCnx);
            _oCnx.Id_Base = -1;
            return true;
        }
        /// <summary>
        /// Adopts another instance's connection instead of opening one; _bConnexionOuverte stays
        /// false, so Terminate on this instance leaves that connection open.
        /// </summary>
        public virtual bool Initialize_Cube_From_Cnx(claDataBaseInfo p_BaseInfo, claDataBase p_base)
        {
            kr();
            _bConnexionOuverte = false;
            _InfoBase = p_BaseInfo;
            _oCnx = p_base.Cnx;
            // Replaces the provider so that the adapters and commands made afterwards run on the
            // borrowed connection.
            _oDataObjectProvider = new claDataObjectProvider(_oCnx);
            return true;
        }
        /// <summary>
        /// Safe to call repeatedly: the flag is cleared after the first close, so fb_Close runs at
        /// most once per open.
        /// </summary>
        public void Terminate()
        {
            if (_bConnexionOuverte)
            {
                base.fb_Close();
            }
            _bConnexionOuverte = false;
        }
        /// <summary>
        /// Overridable defaults: the list fillers add nothing and report false, so a derived class
        /// must override any list it supports.
        /// </summary>
        public virtual bool Test_Table_Importable(eSchemaTable p_Id_Table) { return false; }
        public virtual bool Fill_Liste_Categorie(dsParamERP0 ds) { return false; }
        public virtual bool Fill_Liste_Origine(dsParamERP0 ds) { return false; }
        public virtual bool Fill_Liste_Sect_activite(dsParamERP0 ds) { return false; }
        public virtual bool Fill_Liste_Commercial(dsParamERP0 ds) { return false; }
        public virtual bool Fill_Liste_Suivi_affaire(dsParamERP0 ds) { return false; }
        public virtual bool Fill_Liste_Sect_geo(dsParamERP0 ds) { return false; }
        public virtual bool Fill_Liste_Mode_Reglement(dsParamERP0 ds) { return false; }
        public virtual bool Fill_Liste_Echeance(dsParamERP0 ds) { return false; }
        public virtual bool Fill_Liste_Validite(dsParamERP0 ds) { return false; }
        public virtual bool Fill_Liste_Titre(dsParamERP0 ds) { return false; }
        public virtual bool Fill_Liste_Civilite(dsParamERP0 ds) { return false; }
        public virtual bool Fill_Liste_Forme_juridi(dsParamERP0 ds) { return false; }
        /// <summary>
        /// Clears the label before returning false, so a caller never sees a label left over from
        /// an earlier call.
        /// </summary>
        public virtual bool Init_Libelle_Environnement() { _Lib_Env_Distant = ""; return false; }
        public virtual bool Init_Version_ERP(eTypeCube p_TypeCube) { return false; }
        /// <summary>
        /// Init_Societe_ERP, Init_Environnement_ERP and Fill_Liste_CodeLibelle_Societe default to
        /// success, unlike the other stubs.
        /// </summary>
        public virtual bool Init_Societe_ERP(string p_Cod_Societe_ERP) { return true; }
        public virtual bool Init_Environnement_ERP() { return true; }
        public virtual bool Get_Libelle_Parametre(eParametreERP p_ParametreERP, int p_Indice) { return false; }
        public virtual bool Fill_Liste_Mesures_ERP(dsMesureConfig.dtMesureDataTable dt, string p_AbreviationTableCube, string p_AbreviationCube) { return false; }
        public virtual bool Fill_Liste_CodeLibelle_Societe(DataSet ds) { return true; }
        /// <summary>
        /// Compares dotted versions level by level: -1 when below the minimum or empty, 1 when
        /// above the maximum, 0 otherwise. The ref bounds are only read, and an empty bound skips
        /// that check.
        /// </summary>
        public virtual int ControleVersionBaseERP(string p_Version_ERP, ref string p_Version_Minimale, ref string p_Version_Maximale)
        {
            string[] valeurs;
            int[] val_ini;
            string[] valeurs2;
            int[] val_min;
            int[] val_max;
            int monpoint = 0, i = 0;
            int monpoint2 = 0;
            bool erreur = false;
            // An empty version string is treated as below the minimum, even when no bounds are
            // given.
            if (p_Version_ERP.Length <= 0) return -1;
            string[] str_ini = p_Version_ERP.Split('.');
            val_ini = new int[str_ini.Length];
            for (i = 0; i < str_ini.Length; i++)
            {
                // A part that does not parse stays 0, so "5.x" compares as 5.0.
                if (Int32.TryParse(str_ini[i], out monpoint))
                    val_ini[i] = monpoint;
            }
            if (p_Version_Minimale.Length > 0)
            {
                valeurs = p_Version_Minimale.ToString().Split('.');
                val_min = new int[valeurs.Length];
                for (monpoint2 = 0; monpoint2 < valeurs.Length; monpoint2++)
                    if (Int32.TryParse(valeurs[monpoint2], out monpoint))
                        val_min[monpoint2] = monpoint;
                // A lower major version fails at once; a deeper level is compared only when every
                // level above it is equal and both strings have that level.
                if (val_ini[0] < val_min[0])
                    erreur = true;
                if (!erreur)
                    if (val_ini[0] == val_min[0])
                        if (str_ini.Length > 1 && valeurs.Length > 1)
                        {
                            if (val_ini[1] < val_min[1])
                                erreur = true;

                            if (!erreur)
                            {
                                if (val_ini[1] == val_min[1])
                                    if (str_ini.Length > 2 && valeurs.Length > 2)
                                    {
                                        if (val_ini[2] < val_min[2])
                                        {
                                            erreur = true;
                                        }
                                    }
                            }
                        }
                // The minimum check returns before the maximum check, so erreur is still false
                // when the maximum block starts.
                if (erreur)
                    return -1;
            }
            if (p_Version_Maximale.Length > 0)
            {
                valeurs2 = p_Version_Maximale.ToString().Split('.');
                val_max = new int[valeurs2.Length];
                for (monpoint2 = 0; monpoint2 < valeurs2.Length; monpoint2++)
                    if (Int32.TryParse(valeurs2[monpoint2], out monpoint))
                        val_max[monpoint2] = monpoint;
                // Mirror of the minimum check with the comparisons reversed.
                if (val_ini[0] > val_max[0])
                    erreur = true;

                if (!erreur)
                    if (val_ini[0] == val_max[0])
                        if ((str_ini.Length > 1) && (valeurs2.Length > 1))
                        {
                            if (val_ini[1] > val_max[1])
                                erreur = true;

                            if (!erreur)
                            {
                                // Example: "5.2.1" against maximum "5.2": the major and minor are
                                // equal, but the maximum has no third level, so the patch level is
                                // not compared and the result is 0.
                                if (val_ini[1] == val_max[1])
                                    if ((str_ini.Length > 2) && (valeurs2.Length > 2))
                                    {
                                        if (val_ini[2] > val_max[2])
                                        {
                                            erreur = true;
                                        }
                                    }
                            }
                        }

                if (erreur)
                    return 1;
            }

            return 0;
        }
        /// <summary>
        /// Builds a list query on a cube table filtered by environment and an optional complement,
        /// then fills ds unless only the query text was requested.
        /// </summary>
        public bool Fill_Liste_Bloc(DataSet ds, string p_NomTableCube, string p_ComplementSelect, eDemandeRequeteSQL p_Demande_Requete)
        {
            claDataAdapter oAdapter = _oDataObjectProvider.NewDataAdapter();
            kr();

            // Only normal requests get the temporary-table prefix; other request kinds use the
            // name exactly as passed.
            if (p_Demande_Requete == eDemandeRequeteSQL.ReqNormale)
                p_NomTableCube = _Prefixe_Tables_Temporaires + p_NomTableCube;
            oAdapter.SelectText = c.ng("", 58126) + p_NomTableCube + c.ng("", 63536);
            oAdapter.SelectText =
               oAdapter.SelectText + c.ng("", 59779) + _Id_Env_Distant.ToString();
            if (p_ComplementSelect.Length > 0)
                oAdapter.SelectText += Formater_Complement_Select(p_ComplementSelect);
            oAdapter.SelectText += c.ng("", 58316);
            oAdapter.SelectText += c.ng("", 60924);
            oAdapter.AddTableMappings(c.ng("", 62353));
            // The query text is recorded before any execution, so callers can read it even on the
            // LibelleSociete path below.
            _LastRequest = oAdapter.SelectText;

            // LibelleSociete requests only build the text and return true without touching the
            // database.
            if (p_Demande_Requete == eDemandeRequeteSQL.LibelleSociete)
                return true;

            // On failure the adapter's message is copied to _ErrorMsg rather than passed to
            // f_Catch_Error.
            if (!oAdapter.Fill(ds))
            {
                _ErrorMsg = oAdapter.ErrorMsg;
                return false;
            }
            return true;
        }

        /// <summary>
        /// Loads one block of a cube table: it builds the query, loads the schema, adjusts the
        /// types, then loads the rows. Any failure logs an error and returns false.
        /// </summary>
        public bool Fill_Bloc(DataSet ds, dsCubeSchema.dtCubeInfoRow p_CubeInfo, string p_num_bloc, string p_ComplementSelect, string p_ListeColonnesSelect, bool p_TableJumelleAGerer)
        {
            claDataAdapter oAdapter; string NomTableCube;
            kr();
            oAdapter = _oDataObjectProvider.NewDataAdapter();
            NomTableCube = _Prefixe_Tables_Temporaires + p_CubeInfo.NomTableCube;
            oAdapter.SelectText = c.ng("", 58404) + p_ListeColonnesSelect + c.ng("", 57351) + NomTableCube + 
                c.ng("", 59764);

            /// -- si la table cube a des jumelles
            if ((p_TableJumelleAGerer == true) && (!_bSansTablesJumelles))
            {
                // The join condition comes from the table's primary key columns via
                // Construire_Condition_Jointure.
                oAdapter.SelectText = oAdapter.SelectText + c.ng("", 63739) + NomTableCube + c.ng("", 58925) +
                    Construire_Condition_Jointure(p_CubeInfo.PrimaryKeyTableCube) + c.ng("", 61728);
            }

            /// --- filtre sur la base
            oAdapter.SelectText = oAdapter.SelectText + c.ng("", 61026) + _Id_Env_Distant.ToString();
            // The block number is inserted into the text as given, between two fixed fragments.
            oAdapter.SelectText = oAdapter.SelectText + c.ng("", 58983) + p_num_bloc + c.ng("", 60293);
            if (p_ComplementSelect.Length > 0)
                oAdapter.SelectText += Formater_Complement_Select(p_ComplementSelect);

            oAdapter.AddTableMappings(c.ng("", 63569));
            _LastRequest = oAdapter.SelectText;

            // Clears ds first so that tables from a previous block do not remain beside the new
            // schema.
            ds.Tables.Clear();

            // The schema is loaded before the rows so that DatasetTools.ChangeDatatypeDecimal runs
            // on the column definitions while the tables hold no data.
            if (!oAdapter.FillSchema(ref ds, c.ng("", 63569)))
            {
                base.f_Catch_Error(c.ng("", 62095) + oAdapter.ErrorMsg, "", c.ng("", 59830), NomTableCube);
                return false;
            }

            // A schema load that reports success but creates no table is still treated as a
            // failure.
            if (ds.Tables.Count == 0)
            {
                base.f_Catch_Error(c.ng("", 62906), "", c.ng("", 59830), NomTableCube);
                return false;
            }

            DatasetTools.ChangeDatatypeDecimal(ds);

            if (oAdapter.Fill(ds))
            {
                return true;
            }
            else
            {
                base.f_Catch_Error(oAdapter.ErrorMsg, oAdapter.SelectText, c.ng("", 59830), p_num_bloc);
                return false;
            }
        }
        /// <summary>
        /// Like Fill_Bloc but with an optional lower date bound; ds is passed by ref because
        /// FillSchema takes it by ref.
        /// </summary>
        public bool Fill_Bloc_Date(ref DataSet ds, dsCubeSchema.dtCubeInfoRow p_CubeInfo, string p_num_bloc, DateTime p_DateMin, string p_ComplementSelect, string p_ListeColonnesSelect, bool p_TableJumelleAGerer)
        {
            claDataAdapter oAdapter; string NomTableCube;
            eDataEngine oDataEngine;
            kr();
            oAdapter = _oDataObjectProvider.NewDataAdapter();
            NomTableCube = _Prefixe_Tables_Temporaires + p_CubeInfo.NomTableCube;
            oAdapter.SelectText = c.ng("", 61902) + p_ListeColonnesSelect +
                c.ng("", 62823) + NomTableCube + c.ng("", 60085);

            /// -- si la table cube a des jumelles
            if ((p_TableJumelleAGerer == true) && (!_bSansTablesJumelles))
            {
                oAdapter.SelectText = oAdapter.SelectText + c.ng("", 60798) + NomTableCube + c.ng("", 59005) +
                    Construire_Condition_Jointure(p_CubeInfo.PrimaryKeyTableCube) + c.ng("", 60877);
            }

            /// --- filtre sur la base
            oAdapter.SelectText = oAdapter.SelectText + c.ng("", 60350) + _Id_Env_Distant.ToString();
            oAdapter.SelectText = oAdapter.SelectText + c.ng("", 63167) + p_num_bloc + c.ng("", 63336);
            // The complement is formatted even when empty, in which case an empty string sits
            // between the two identical fragments.
            oAdapter.SelectText = oAdapter.SelectText + c.ng("", 63069) + Formater_Complement_Select(p_ComplementSelect) + c.ng("", 63069);

            // DateTime.MinValue means no date bound, and nothing is appended.
            if (p_DateMin != System.DateTime.MinValue)
            {
                oDataEngine = _oCnx.DataEngine;
                // ODBC formats the date through the provider's SQLvalue_Date; SQL Server uses
                // ToString with a fixed format fragment. Any other engine logs an error and
                // returns false before running any query.
                if (oDataEngine != eDataEngine.ODBC)
                {

                    if (oDataEngine != eDataEngine.SQLServer)
                    {
                        base.f_Catch_Error(
                            c.ng("", 62074),
                            oAdapter.SelectText, c.ng("", 59284), p_num_bloc);
                        return false;
                    }
                    else
                        oAdapter.SelectText = oAdapter.SelectText + c.ng("", 57916) + 
                            p_DateMin.ToString(c.ng("", 62422)) + c.ng("", 57640);
                }
                else
                    oAdapter.SelectText = oAdapter.SelectText + c.ng("", 57969) + _oDataObjectProvider.SQLvalue_Date(p_DateMin);
            }

            oAdapter.AddTableMappings(c.ng("", 62662));

            _LastRequest = oAdapter.SelectText;

            // Cleared for the same reason as in Fill_Bloc, before the schema is reloaded.
            ds.Tables.Clear();

            if (!oAdapter.FillSchema(ref ds, c.ng("", 62662)))
            {
                base.f_Catch_Error(c.ng("", 61457) + oAdapter.ErrorMsg, "", c.ng("", 59284), NomTableCube);
                return false;
            }

            if (ds.Tables.Count == 0)
            {
                base.f_Catch_Error(c.ng("", 63540), "", c.ng("", 59284), NomTableCube);
                return false;
            }

            DatasetTools.ChangeDatatypeDecimal(ds);

            if (oAdapter.Fill(ds))
            {
                return true;
            }
            else
            {
                base.f_Catch_Error(oAdapter.ErrorMsg, oAdapter.SelectText, c.ng("", 59284), p_num_bloc);
                return false;
            }

        }

        /// <summary>
        /// Turns a ';'-separated list of key columns into a join condition, with one clause per
        /// column and a separator fragment between clauses.
        /// </summary>
        private string Construire_Condition_Jointure(string p_str)
        {
            string condition = "";
            if (p_str.Length <= 0)
                return "";
            string[] colonnes = p_str.Split(';');
            int j = 0;
            while (j < colonnes.Length)
            {
                string s = colonnes[j];

                if (condition.Length > 0)
                {
                    condition += c.ng("", 59636);
                }
                // Example: "A;B" yields a clause for A, then the separator, then a clause for B;
                // each clause uses its column name twice.
                condition = condition + c.ng("", 60965) + s + c.ng("", 60215) + s;
                j++;
            }
            return condition;
        }

        /// <summary>
        /// Reads an entire prefixed table for the current environment, loading its schema first
        /// only when asked to.
        /// </summary>
        public bool Fill_Table(DataSet ds, string p_NomTable, bool p_AvecSchema)
        {
            claDataAdapter oAdapter; string NomTable;
            kr();
            oAdapter = _oDataObjectProvider.NewDataAdapter();
            NomTable = _Prefixe_Tables_Temporaires + p_NomTable;
            oAdapter.SelectText = c.ng("", 62506) + NomTable;
            oAdapter.SelectText = oAdapter.SelectText + c.ng("", 60759) + _Id_Env_Distant.ToString();
            // The mapping uses the name without the prefix, while the query text uses the prefixed
            // name.
            oAdapter.AddTableMappings(p_NomTable);
            if (p_AvecSchema)
            {
                if (!oAdapter.FillSchema(ref ds, p_NomTable))
                {
                    base.f_Catch_Error(c.ng("", 62288) + oAdapter.ErrorMsg, "", c.ng("", 58497), p_NomTable);
                    return false;
                }
            }
            // Unlike the block methods, this does not record _LastRequest; the query text goes
            // only into the error report.
            if (oAdapter.Fill(ds))
            {
                return true;
            }
            base.f_Catch_Error(oAdapter.ErrorMsg, oAdapter.SelectText, c.ng("", 58497), p_NomTable);
            return false;
        }
        /// <summary>
        /// Counts the rows of a prefixed table for this environment into _Result_Count and returns
        /// true on success even when no row comes back.
        /// </summary>
        public bool Count_NbEnr_Table(string p_NomTable, string p_ComplementSelect)
        {
            claDataCommand oCmd;
            string NomTable;
            kr();
            oCmd = _oDataObjectProvider.NewDataCommand();
            NomTable = _Prefixe_Tables_Temporaires + p_NomTable;
            oCmd.CommandText = c.ng("", 61323) + NomTable + c.ng("", 62005) + _Id_Env_Distant.ToString();
            if (p_ComplementSelect.Length > 0)
            {
                oCmd.CommandText += Formater_Complement_Select(p_ComplementSelect);
            }
            _LastRequest = oCmd.CommandText;
            // Errors go to _ErrorMsg, not f_Catch_Error, like in Fill_Liste_Bloc.
            if (!oCmd.ExecuteScalar())
            {
                _ErrorMsg = oCmd.ErrorMsg;
                return false;
            }
            // No result row leaves _Result_Count as it was, so the caller may see the previous
            // count.
            if (oCmd.NotFound)
                return true;
            _Result_Count = Convert.ToInt32(oCmd.Result);
            return true;
        }
        /// <summary>
        /// Stores the table's maximum date for this environment in _MaxDate; false only when the
        /// command fails.
        /// </summary>
        public bool Get_Max_Date_Table(string p_NomTable)
        {
            claDataCommand oCmd;
            string NomTable;
            kr();
            oCmd = _oDataObjectProvider.NewDataCommand();
            NomTable = _Prefixe_Tables_Temporaires + p_NomTable;
            oCmd.CommandText = c.ng("", 58156) + NomTable + c.ng("", 58657) + _Id_Env_Distant.ToString();
            if (!oCmd.ExecuteScalar())
            {
                base.f_Catch_Error(oCmd.ErrorMsg, oCmd.CommandText, c.ng("", 63454), p_NomTable);
                return false;
            }
            // A NULL aggregate, for example from an empty table, becomes DateTime.MinValue instead
            // of an exception from Convert.ToDateTime.
            if (Convert.IsDBNull(oCmd.Result))
            {
                _MaxDate = DateTime.MinValue;
                return true;
            }
            _MaxDate = Convert.ToDateTime(oCmd.Result);
            return true;
        }
        /// <summary>
        /// Stores the table's minimum date for this environment in _MinDate; false only when the
        /// command fails.
        /// </summary>
        public bool Get_Min_Date_Table(string p_NomTable)
        {
            claDataCommand oCmd;
            string NomTable;
            kr();
            oCmd = _oDataObjectProvider.NewDataCommand();
            NomTable = _Prefixe_Tables_Temporaires + p_NomTable;
            oCmd.CommandText = c.ng("", 59749) + NomTable + c.ng("", 62455) + _Id_Env_Distant.ToString();
            if (!oCmd.ExecuteScalar())
            {
                base.f_Catch_Error(oCmd.ErrorMsg, oCmd.CommandText, c.ng("", 62345), p_NomTable);
                return false;
            }
            // A NULL result becomes DateTime.MaxValue, the opposite sentinel of
            // Get_Max_Date_Table.
            if (Convert.IsDBNull(oCmd.Result))
            {
                _MinDate = DateTime.MaxValue;
                return true;
            }
            _MinDate = Convert.ToDateTime(oCmd.Result);
            return true;
        }
        /// <summary>
        /// Trims the complement and prefixes it with one of two fragments depending on how it
        /// starts; an empty or all-blank complement yields "".
        /// </summary>
        private string Formater_Complement_Select(string p_Complement)
        {
            string complement = p_Complement.Trim();
            p_Complement = complement;
            if (p_Complement.Length > 0)
            {
                // The test uppercases the complement, so it ignores the case of the leading text.
                if (!(p_Complement.ToUpper().StartsWith(c.ng("", 62824))))
                {
                    return c.ng("", 58944) + p_Complement;
                }
                return c.ng("", 62427) + p_Complement;
            }
            return "";
        }
        /// <summary>
        /// Gives each version dictionary one key per cube type with an empty string, so derived
        /// code can assign by indexer without adding keys first.
        /// </summary>
        private void Initialiser_Versions_ERP()
        {
            _Version_ERP = new Dictionary<eTypeCube, string>();
            _Version_Minimale_ERP = new Dictionary<eTypeCube, string>();
            _Version_Maximale_ERP = new Dictionary<eTypeCube, string>();
            foreach (eTypeCube et in System.Enum.GetValues(typeof(eTypeCube)))
            {
                // Inconnu and Tous are left out, so looking them up in these dictionaries throws
                // KeyNotFoundException.
                if ((et != eTypeCube.Inconnu) && (et != eTypeCube.Tous))
                {
                    _Version_ERP.Add(et, "");
                    _Version_Minimale_ERP.Add(et, "");
                    _Version_Maximale_ERP.Add(et, "");
                }
            }
        }
    }
}
