/*
 * Reads and writes groups (crmd_groupe) through adapters that the constructor builds once and the
 * public methods then reuse. One adapter loads and saves a single group by id, one fills the whole
 * list for the current environment, and one fills a tooltip row with the group's label, creation
 * date and a site count. The label lookup, the id lookup by name and the configurable list build
 * their SQL on each call instead. Fill methods report failure either by returning false after
 * f_Catch_Error or, for the plain list, through f_Throw_Error.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using CalreVo.Data;
using System.Data;
using ReflexClient.Common;

namespace ReflexClient.DataLayer
{
    /// <summary>
    /// Mots des requêtes SQL sur les groupes
    /// </summary>
    internal static class VSDbConvert
    {
        public const string DBCommand_Select = "SELECT ";
        public const string DBCommand_From = " FROM ";
        public const string DBCommand_Where = " WHERE ";
        public const string DBCommand_GroupBy = " GROUP BY ";
        public const string DBCommand_NewRow = "SELECT * FROM crmd_groupe WHERE id_groupe = @id_groupe";
    }

    /// <summary>
    /// Tables de correspondance des listes de groupes
    /// </summary>
    internal static class VSDbForeignKey
    {
        public const string TableMappingsGroup = "crmd_groupe";
    }

    /// <summary>
    /// All adapters are built in the constructor, so any public fill or update can be called
    /// straight after construction.
    /// </summary>
    public class claDataGroupe : claDataEntity 
    {
        #region constructeur et destructeur

        /// <summary>
        /// Constructeur
        /// </summary>
        /// <param name="p_Id_env">identifiant de l'environnement</param>
        /// <param name="p_UserInfo">User connecte</param> 
        /// <param name="p_Base">Instance de la base de données</param>
        public claDataGroupe(Byte p_Id_env,
                             claUserInfo p_UserInfo,
                             claDataBaseReflex p_Base)
            : base(p_Id_env, p_UserInfo, p_Base, eSchemaTable.crmd_groupe)
        {
            // The three init calls only configure adapters; nothing is read from the database
            // until a public method runs.
            f_Init_CRUD();
            f_Init_Fill_Liste_groupes();
            f_Init_Fill_Groupe_ToolTip();
        }
        #endregion

        #region Parametres

        /// <summary>
        /// Stays -1 until a caller sets it.
        /// </summary>
        private int _ListeParam_Id_Groupe = -1;

        public int ListeParam_Id_Groupe
        {
            get { return _ListeParam_Id_Groupe; }
            set { _ListeParam_Id_Groupe = value; }
        }

        #endregion

        #region Les adaptateurs
        /// <summary>
        /// The single-group adapter both fills and saves, so its select, write and where parameters
        /// must all name the same id_groupe column.
        /// </summary>
        private CalreVo.Data.claDataAdapter _Adapter_New_CRUD_Groupe;
        private CalreVo.Data.claDataAdapter _Adapter_Group_ToolTip;
        private CalreVo.Data.claDataAdapter _Adapter_CRUD_Groupe;

        #endregion

        #region Init

        /// <summary>
        /// Initialisation des adaptateurs update/insert/delete
        /// </summary>
        private void f_Init_CRUD()
        {
            // Table des groupes
            ReflexClient.Common.dsGroupe0.crmd_groupeDataTable t_Groupe = new ReflexClient.Common.dsGroupe0.crmd_groupeDataTable();

            // Built from an empty dsGroupe0 table only to get the column definitions that the
            // parameters below are bound to.
            _Adapter_New_CRUD_Groupe = this._oDataObjectProvider.NewDataAdapter();;

            _Adapter_New_CRUD_Groupe.AddTableMappings(t_Groupe.TableName);

            _Adapter_New_CRUD_Groupe.SelectText = VSDbConvert.DBCommand_NewRow;
            _Adapter_New_CRUD_Groupe.AddSelectParameter(t_Groupe.id_groupeColumn);

            // Write parameters are used for both insert and update; the insert-only ones below add
            // the environment, id and creation audit columns, which an update leaves untouched.
            _Adapter_New_CRUD_Groupe.AddWriteParameter(t_Groupe.annuleColumn);
            _Adapter_New_CRUD_Groupe.AddWriteParameter(t_Groupe.lib_groupeColumn);
            _Adapter_New_CRUD_Groupe.AddWriteParameter(t_Groupe.soundexColumn);
            _Adapter_New_CRUD_Groupe.AddWriteParameter(t_Groupe.site_webColumn);
            _Adapter_New_CRUD_Groupe.AddWriteParameter(t_Groupe.nb_sitesColumn);
            _Adapter_New_CRUD_Groupe.AddWriteParameter(t_Groupe.nb_salariesColumn);
            _Adapter_New_CRUD_Groupe.AddWriteParameter(t_Groupe.id_nationaliteColumn);
            _Adapter_New_CRUD_Groupe.AddWriteParameter(t_Groupe.id_user_modifColumn);
            _Adapter_New_CRUD_Groupe.AddWriteParameter(t_Groupe.date_modifColumn);
            _Adapter_New_CRUD_Groupe.AddWriteParameter(t_Groupe.date_consultationColumn);
            _Adapter_New_CRUD_Groupe.AddWriteParameter(t_Groupe.favoriColumn);

            _Adapter_New_CRUD_Groupe.AddInsertParameter(t_Groupe.id_envColumn);
            _Adapter_New_CRUD_Groupe.AddInsertParameter(t_Groupe.id_groupeColumn);
            _Adapter_New_CRUD_Groupe.AddInsertParameter(t_Groupe.id_user_creationColumn);
            _Adapter_New_CRUD_Groupe.AddInsertParameter(t_Groupe.date_creationColumn);

            // Updates and deletes target the row by id_groupe alone.
            _Adapter_New_CRUD_Groupe.AddWhereParameter(t_Groupe.id_groupeColumn);

            // Must come after every parameter is added, since the write commands are generated
            // from the parameters registered so far.
            _Adapter_New_CRUD_Groupe.BuildWriteCommands();
        }

        #endregion InitCRUD

        #region Lists

        /// <summary>
        /// Initialisation de la méthode Fill_Liste_groupe
        /// </summary>
        private void f_Init_Fill_Liste_groupes()
        {
            _Adapter_CRUD_Groupe = _oDataObjectProvider.NewFillAdapter();

            _Adapter_CRUD_Groupe.SelectText  = VSDbConvert.DBCommand_Select + "rgr.*";
            _Adapter_CRUD_Groupe.SelectText += VSDbConvert.DBCommand_From + "crmd_groupe" + " rgr ";
            // The environment id is written into the SQL text here, so this adapter always lists
            // the groups of the environment the object was built with.
            _Adapter_CRUD_Groupe.SelectText += VSDbConvert.DBCommand_Where + " rgr.id_env = " + _Id_env.ToString();

            _Adapter_CRUD_Groupe.AddTableMappings(VSDbForeignKey.TableMappingsGroup);
        }
        #endregion List

        #region Group tooltip
        /// <summary>
        /// Initialisation de la méthode Fill_Groupe_ToolTip
        /// </summary>
        private void f_Init_Fill_Groupe_ToolTip()
        {
            ReflexClient.Common.dsGroupe2.crmd_groupeDataTable t_Groupe = new ReflexClient.Common.dsGroupe2.crmd_groupeDataTable();

            _Adapter_Group_ToolTip = _oDataObjectProvider.NewDataAdapter();

            _Adapter_Group_ToolTip.AddTableMappings(t_Groupe.TableName);

            // Unlike the list adapter, the environment is a parameter here, so the tooltip can be
            // filled for any environment passed to Fill_Groupe_ToolTip.
            _Adapter_Group_ToolTip.AddSelectParameter(t_Groupe.id_groupeColumn);
            _Adapter_Group_ToolTip.AddSelectParameter(t_Groupe.id_envColumn);

            _Adapter_Group_ToolTip.SelectText = VSDbConvert.DBCommand_Select;
            // Style 103 formats the date as dd/mm/yyyy text, so date_creation comes back as a
            // string.
            _Adapter_Group_ToolTip.SelectText += " rgr.id_groupe, rgr.lib_groupe , convert(varchar(10) , rgr.date_creation, 103) as date_creation ";
            _Adapter_Group_ToolTip.SelectText += " , ISNULL(COUNT(DISTINCT cs1.id_site), 0) AS nb_sites ";
            _Adapter_Group_ToolTip.SelectText += VSDbConvert.DBCommand_From + "crmd_groupe" + " rgr ";
            // The join keeps at most one site per group: the first site returned for the client
            // with the lowest id_client. COUNT(DISTINCT) is therefore 0 or 1; for example, clients
            // 5 and 9 in the group give one site of client 5 and nb_sites = 1, while a group with
            // no client gets a null join and nb_sites = 0.
            _Adapter_Group_ToolTip.SelectText += " left join CRMD_Site cs1 on cs1.id_site = (select top 1 cs.id_site from CRMD_Site cs inner join "
                                                   + " CRMD_Client cc on cs.id_client=cc.id_client "
                                                   + " WHERE cc.id_groupe=rgr.id_groupe order by cc.id_client)";
            // The GROUP BY lists every non-aggregated selected column, which the COUNT requires.
            _Adapter_Group_ToolTip.SelectText += VSDbConvert.DBCommand_Where + " rgr.id_env = @id_env"
                                                 + " and rgr.id_groupe = @id_groupe"
                                                 + VSDbConvert.DBCommand_GroupBy
                                                 + " rgr.id_groupe, "
                                                 + " rgr.lib_groupe, "
                                                 + " rgr.date_creation ";
        }
        #endregion

        #region Public Update

        /// <summary>
        /// Appelle de l'adaptateur pour la table .
        /// </summary>
        public bool Fill_Detail_groupe(ReflexClient.Common.dsGroupe0 ds, int p_id_groupe)
        {
            // Loads one row into ds; an unknown id still counts as success and only leaves the
            // table empty.
            _Adapter_New_CRUD_Groupe.set_SelectParameters("@id_groupe", p_id_groupe);

            if (!_Adapter_New_CRUD_Groupe.Fill(ds))
            {
                // On failure the SQL text and id are handed to f_Catch_Error and the caller gets
                // false instead of an exception.
                this.f_Catch_Error(_Adapter_New_CRUD_Groupe.ErrorMsg , 
                                   _Adapter_New_CRUD_Groupe.SelectText, 
                                   "ReflexClient.DataLayer.claDataGroupe.Update_Groupe" , 
                                   p_id_groupe.ToString());
                return false;
            }
            return true;
        }

        /// <summary>
        /// Appelle de l'adaptateur pour la table Tooltip
        /// </summary>
        public bool Fill_Groupe_ToolTip(ReflexClient.Common.dsGroupe2 ds , int p_id_env , int p_id_groupe)
        {
            // Both parameters must be set on each call, because the adapter keeps the values from
            // the previous call.
            _Adapter_Group_ToolTip.set_SelectParameters("@id_env", p_id_env);
            _Adapter_Group_ToolTip.set_SelectParameters("@id_groupe", p_id_groupe);
            if (!_Adapter_Group_ToolTip.Fill(ds))
            {
                this.f_Catch_Error(_Adapter_Group_ToolTip.ErrorMsg ,
                                   _Adapter_Group_ToolTip.SelectText,
                                   "ReflexClient.DataLayer.claDataGroupe.Fill_Groupe_ToolTip" , 
                                   p_id_groupe.ToString());
                return false;
            }
            return true;
        }

        /// <summary>
        /// Appelle de l'adaptateur pour la table .
        /// </summary>
        public bool Update_Detail_groupe(ReflexClient.Common.dsGroupe0 ds)
        {
            // Pushes the pending inserts, updates and deletes of ds through the write commands
            // built in f_Init_CRUD.
            if (!_Adapter_New_CRUD_Groupe.Update(ds))
            {
                // The error report reads the id from the first row of crmd_groupe, so it relies on
                // ds holding at least one group row.
                this.f_Catch_Error(_Adapter_New_CRUD_Groupe.ErrorMsg ,
                                   _Adapter_New_CRUD_Groupe.SelectText ,
                                   "ReflexClient.DataLayer.claDataGroupe.Update_Groupe" ,
                                   ds.crmd_groupe[0].id_groupe.ToString());
                return false;
            }
            return true;
        }

        #endregion

        #region Public 2
        /// <summary>
        /// No return value: failure is passed to f_Throw_Error instead of being reported through a
        /// flag.
        /// </summary>
        public void Fill_Liste_groupe(ReflexClient.Common.dsGroupe1 ds)
        {
            if (!_Adapter_CRUD_Groupe.Fill(ds))
            {
                f_Throw_Error(_Adapter_CRUD_Groupe.ErrorMsg , 
                              _Adapter_CRUD_Groupe.SelectText, 
                              "ReflexClient.DataLayer.claDataGroupe.Fill_Liste_groupe", 
                              "");
            }
        }

        /// <summary>
        /// Recherche un libelle de groupe via son identifiant
        /// </summary>
        public bool GetLibelle_ById(int p_Id_Groupe)
        {
            CalreVo.Data.claDataCommand t_Command;

            t_Command = this._oDataObjectProvider.NewDataCommand();

            // Resets the shared result fields first, so a group that is not found leaves the reset
            // values in place.
            f_Raz_Result();

            // Builds, for example, "SELECT lib_groupe FROM crmd_groupe WHERE id_groupe = 12"; this
            // query has no environment filter.
            t_Command.CommandText = VSDbConvert.DBCommand_Select
                                    + "lib_groupe"
                                    + VSDbConvert.DBCommand_From + "crmd_groupe"
                                    + VSDbConvert.DBCommand_Where + "id_groupe" + " = " + p_Id_Groupe.ToString();

            if (!t_Command.ExecuteScalar())
            {
                f_Catch_Error(t_Command.ErrorMsg , 
                              t_Command.CommandText , 
                              "ReflexClient.DataLayer.claDataGroupe.GetLibelle_ById", 
                              p_Id_Groupe.ToString());
                return false;
            }
            else
            {
                // A missing group is treated as success: the method returns true and
                // _Result_Libelle is left as reset above.
                if (t_Command.NotFound)
                    return true;

                // The scalar is cast straight to string.
                _Result_Libelle = ((string)t_Command.Result); 
            }
            return true;
        }
        #endregion

        #region Private
        /// <summary>
        /// Adds each column that is checked in _dt_Champs and not yet in p_Control to both lists,
        /// wrapped in the convert function, and records it in p_Control so that later calls with
        /// the same list skip it.
        /// </summary>
        private void f_CallDataSections(ref DataTable p_Table,
                                        ref System.Collections.Generic.List<string> p_Control,
                                        ref string p_ColumnsList,
                                        ref string p_ParametersList,
                                        string convert)
        {
            string t_ConvertField = "";

            f_Raz_Result();

            foreach (DataColumn t_Column in p_Table.Columns)
            {
                if (_dt_Champs.FieldChecked(t_Column.ColumnName) &&
                    !p_Control.Contains(t_Column.ColumnName))
                {
                    // For example, with convert "UPPER" and column lib_groupe both lists get
                    // "UPPER(lib_groupe) , ", so the caller has to trim the trailing separator.
                    t_ConvertField = convert + "(" + t_Column.ColumnName;

                    p_ColumnsList = p_ColumnsList + t_ConvertField + ") , ";
                    p_ParametersList = p_ParametersList + t_ConvertField + ") , ";
                    p_Control.Add(t_Column.ColumnName);
                }
            }
        }
        #endregion

        /// <summary>Id du groupe de l'environnement qui porte ce nom (casse ignorée), 0 si aucun.</summary>
        public bool GetId_ByLibelle(string p_lib_groupe)
        {
            // UPPER on both sides makes the match ignore case; TOP 1 with ORDER BY id_groupe picks
            // the lowest id when several groups share the name.
            return fa_Lire_Id("GetId_ByLibelle", p_lib_groupe,
                "SELECT TOP 1 id_groupe FROM crmd_groupe WHERE id_env = @id_env AND UPPER(lib_groupe) = UPPER(@lib_groupe) ORDER BY id_groupe",
                ("@id_env", eDataType.Tinyint, _Id_env), ("@lib_groupe", eDataType.String, p_lib_groupe));
        }

        /// <summary>Liste paramétrable : les champs cochés de dt_Champs, avec le filtre, les annulés ou non et les colonnes récent/nouveau.</summary>
        public void Fill_Liste_Parametrable_Groupes(DataSet ds, eDemandeRequeteSQL p_Demande_Requete)
        {
            claRequeteSQL oRequete = new claRequeteSQL();

            // The steps run in a fixed order: reset the results, add the checked simple fields,
            // add the common filter and cancelled-row SQL, add the recent/new columns, then run
            // the query.
            f_Raz_Result();
            // The dsGroupe0 table is used only as the column schema to check fields against, and
            // the empty list means no column is excluded at the start.
            oRequete.ListeParam_Ajouter_Champs_Simples(_dt_Champs, new dsGroupe0.crmd_groupeDataTable(), new List<string>(), _oSchemaTable.Alias_Table);
            fa_ListeParam_Construire_SQL_Commun(ref oRequete);
            fa_Construire_SQL_Recent_Nouveau(ref oRequete, _oSchemaTable.Alias_Table);
            fa_ListeParam_Lancer_Requete(ds, p_Demande_Requete, oRequete);
        }
    }
}
