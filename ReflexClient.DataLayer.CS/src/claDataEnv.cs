//----------------------------------------------------------------------------------------------
using CalreVo.Data;
using System.Windows;
using ReflexClient.Common;
//----------------------------------------------------------------------------------------------

namespace ReflexClient.DataLayer
{
    // Liste de fonctions Data Access pour les objets DATA_ENV.
    //------------------------------------------------------------------------------------
    public class claDataEnv : claDataAccess4
    {
        // Class attributes.
        //-------------------------------------------------------------------------------------
        private claDataAdapter _oDA_Base;
        //-------------------------------------------------------------------------------------

        // Class constructor.
        //-------------------------------------------------------------------------------------
        public claDataEnv(claDataBase p_Base) : base(0, p_Base)
        {
            // The constructor builds the shared adapter once, so Fill_Detail_Env and
            // Update_Detail_Env both work through the same select, insert, write and where
            // parameters set up here.
            _InitialiseDataAdapters();
        }
        //-------------------------------------------------------------------------------------

        // Initialise Data Adapters.
        //---------------------------------------------------------------------------
        private void _InitialiseDataAdapters()
        {
            //------------------------------
            _oDA_Base = _oDataObjectProvider.NewDataAdapter();
            //------------------------------

            //------------------------------
            _oDA_Base.SelectText =
                "SELECT"
                + " LIB_ENV"
                + " FROM DATA_ENV";
            // The select text ends with the comparison operator and no value of its own; the id
            // comes from the select parameter registered next, whose value Fill_Detail_Env sets by
            // the name "p_id_env" before each fill.
            _oDA_Base.SelectText += " WHERE ID_ENV =";
            _oDA_Base.AddSelectParameter(
                "ID_ENV",
                "p_id_env",
                eDataType.Tinyint,
                false);
            //------------------------------
            _oDA_Base.AddInsertParameter(
                "ID_ENV",
                "p_id_env",
                eDataType.Tinyint,
                false);
            // Four write columns are registered in order, typed String, String, Boolean and
            // Integer; each passes false as the last argument, as the id parameters do.
            _oDA_Base.AddWriteParameter(
                "WRITE_COL_1",
                "p_write_col_1",
                eDataType.String,
                false);
            _oDA_Base.AddWriteParameter(
                "WRITE_COL_2",
                "p_write_col_2",
                eDataType.String,
                false);
            _oDA_Base.AddWriteParameter(
                "WRITE_COL_3",
                "p_write_col_3",
                eDataType.Boolean,
                false);
            _oDA_Base.AddWriteParameter(
                "WRITE_COL_4",
                "p_write_col_4",
                eDataType.Integer,
                false);
            // The where parameter reuses ID_ENV with the same name and Tinyint type as the select
            // and insert parameters, so the row written by an update is keyed on the environment
            // id.
            _oDA_Base.AddWhereParameter(
                "ID_ENV",
                "p_id_env",
                eDataType.Tinyint,
                false);
            //------------------------------

            _oDA_Base.AddTableMappings("data_env");
            // The write commands are built only after every parameter and the table mapping are
            // registered; Update_Detail_Env relies on the commands built here and reports their
            // UpdateText on failure.
            _oDA_Base.BuildWriteCommands();
        }
        //---------------------------------------------------------------------------

        // Retourne les infos max sur un environnement donné.
        //-------------------------------------------------------------------------------------
        public bool Fill_Detail_Env(dsEnv0 ds, byte p_id_env)
        {
            // The shared adapter's parameter value is overwritten on each call; the byte argument
            // matches the Tinyint type declared for p_id_env.
            _oDA_Base.set_SelectParameters("p_id_env", p_id_env);

            // A failed fill is reported through f_Catch_Error, not f_Throw_Error as elsewhere in
            // this class, and the caller learns of it only from the false return.
            if (!_oDA_Base.Fill(ds))
            {
                f_Catch_Error(_oDA_Base.ErrorMsg, _oDA_Base.SelectText, "Fill_Detail_Env", "");
                return false;
            }
            else
                return true;
        }
        //-------------------------------------------------------------------------------------

        // Enregistre le détail de l'environnement.
        //-------------------------------------------------------------------------------------
        public void Update_Detail_Env(dsEnv0 ds)
        {
            // Update writes the dataset's changes through the commands built at construction; the
            // error report carries the adapter's UpdateText for context.
            if (!_oDA_Base.Update(ds))
            {
                f_Throw_Error(_oDA_Base.ErrorMsg, _oDA_Base.UpdateText, "Update_Detail_Env", "");
            }
        }
        //-------------------------------------------------------------------------------------

        // Construit la liste des environnements.
        //-------------------------------------------------------------------------------------
        public void Fill_Liste_Env(dsEnv0 ds, bool p_Avec_Env_0, bool p_Avec_Env_1)
        {
            // A new adapter is created per call, so this query's select text and mapping leave the
            // shared _oDA_Base untouched.
            claDataAdapter oDA = _oDataObjectProvider.NewDataAdapter();

            // The flags are checked in order and only one filter is applied: (true, true) selects
            // ENV_0 = 1 rows only, (false, true) selects ENV_1 = 1 rows, and (false, false)
            // returns every row.
            if (p_Avec_Env_0)
                oDA.SelectText =
                    "SELECT *"
                    + " FROM DATA_ENV"
                    + " WHERE ENV_0 = 1";
            else
                if (p_Avec_Env_1)
                oDA.SelectText =
                    "SELECT *"
                    + " FROM DATA_ENV"
                    + " WHERE ENV_1 = 1";
            else
                oDA.SelectText =
                    "SELECT *"
                    + " FROM DATA_ENV";

            // The mapping name matches the one on the shared adapter, so list rows land in the
            // same data_env table of the dataset as the detail rows.
            oDA.AddTableMappings("data_env");

            if (!oDA.Fill(ds))
            {
                f_Throw_Error(oDA.ErrorMsg, oDA.SelectText, "Fill_Liste_Env", "");
            }
        }
        //-------------------------------------------------------------------------------------

        // Construit la liste des environnements de consolidation
        // Les env consolidés aux env de controle ne sont plus considérés pour la saisie des ecarts
        //-------------------------------------------------------------------------------------
        public void Fill_Liste_Env_Consolide(dsEnv0 ds)
        {
            claDataAdapter oDA = _oDataObjectProvider.NewDataAdapter();

            // Rows flagged ENV_2 = 1 are kept only when ID_ENV_TABOU is 0, and they come back
            // sorted by LIB_ENV.
            oDA.SelectText =
                @"SELECT *
                    FROM DATA_ENV
                    WHERE ENV_2 = 1
                          AND ID_ENV_TABOU = 0
                    ORDER BY LIB_ENV"
                ;

            oDA.AddTableMappings("data_env");

            if (!oDA.Fill(ds))
            {
                f_Throw_Error(oDA.ErrorMsg, oDA.SelectText, "Fill_Liste_Env_Consolide", "");
            }
        }
        //-------------------------------------------------------------------------------------

        /// <summary>
        /// Charge le libelle de l'environnement
        /// </summary>
        //-------------------------------------------------------------------------------------
        public bool Get_Lib_Env(short p_Id_Env)
        {
            // The id is concatenated as the short's text, so 5 gives "WHERE ID_ENV = 5"; callers
            // read the label from _Result_Libelle, which is assigned only on the success path
            // below.
            claDataCommand oDC = _oDataObjectProvider.NewDataCommand();

            //------------------------------
            f_Raz_Result();
            //------------------------------

            oDC.CommandText =
                "SELECT LIB_ENV"
                + " FROM DATA_ENV"
                + " WHERE ID_ENV = " + p_Id_Env.ToString()
                ;

            // ExecuteScalar returns a success flag; on failure f_Throw_Error runs, and false is
            // returned if control gets back here.
            if (!oDC.ExecuteScalar())
            {
                f_Throw_Error(oDC.ErrorMsg, oDC.CommandText, "Get_Lib_Env", "");
                return false;
            }

            // When no row matches, false is returned and _Result_Libelle is not assigned by this
            // method.
            if (oDC.NotFound) return false;

            // The scalar result is stored as text for the caller to read after a true return.
            _Result_Libelle = oDC.Result.ToString();

            return true;
        }
        //-------------------------------------------------------------------------------------

        // Met à jour le libelle de l'environnement.
        //-------------------------------------------------------------------------------------
        public void Update_Lib_Env_1(string p_Lib)
        {
            claDataCommand oDC = _oDataObjectProvider.NewDataCommand();

            // The new label is formatted through SQLvalue_String before concatenation; the target
            // row is named by the $ID_ENV$ token written into the text as is, since the method
            // takes no id.
            oDC.CommandText =
                "UPDATE DATA_ENV SET LIB_ENV = " + _oDataObjectProvider.SQLvalue_String(p_Lib) +
                " WHERE ID_ENV = $ID_ENV$";

            // ExecuteScalar runs the UPDATE; only its success flag is checked and no result is
            // read.
            if (!oDC.ExecuteScalar())
            {
                f_Throw_Error(oDC.ErrorMsg, oDC.CommandText, "Update_Lib_Env_1", "");
            }
        }
        //-------------------------------------------------------------------------------------

        // Indique si un utilisateur est déclaré pour cet environnement.
        //-------------------------------------------------------------------------------------
        public bool Exists_1_User(int p_Id_Env)
        {
            // The id is concatenated into a COUNT(*) over DATA_USER, so one query answers whether
            // any user row carries it.
            claDataCommand oDC = _oDataObjectProvider.NewDataCommand();

            oDC.CommandText =
                "SELECT COUNT(*) FROM DATA_USER WHERE ID_ENV = " + p_Id_Env.ToString() + "";

            if (!oDC.ExecuteScalar())
            {
                f_Throw_Error(oDC.ErrorMsg, oDC.CommandText, "Exists_1_User", "");
                return false;
            }

            // The scalar is cast to int and any count of one or more gives true: 3 users gives
            // true, 0 gives false.
            if ((int)oDC.Result >= 1)
                return true;
            else
                return false;
        }
        //-------------------------------------------------------------------------------------

        // Vérifie si un environnement existe.
        //-------------------------------------------------------------------------------------
        public bool Exists_Env(int p_Id_Env)
        {
            // Same pattern as Exists_1_User, counting DATA_ENV rows for the id instead of user
            // rows.
            claDataCommand oDC = _oDataObjectProvider.NewDataCommand();

            oDC.CommandText =
                "SELECT COUNT(*) FROM DATA_ENV WHERE ID_ENV = " + p_Id_Env.ToString() + "";

            if (!oDC.ExecuteScalar())
            {
                f_Throw_Error(oDC.ErrorMsg, oDC.CommandText, "Exists_Env", "");
                return false;
            }

            // A count of 1 gives true and 0 gives false; the cast to int assumes the scalar comes
            // back as an int.
            if ((int)oDC.Result >= 1)
                return true;
            else
                return false;
        }
        //-------------------------------------------------------------------------------------

        // Vérifie si un code env de consolidation existe pour un environnement.
        //-------------------------------------------------------------------------------------
        public bool Exists_Cod_Env_Consolidation(string p_Cod_Env_Consolidation, int p_Id_Env_Tabou)
        {
            // Both conditions must match: the code, formatted by SQLvalue_String, and the id for
            // ID_ENV_TABOU, e.g. a given code with 0 counts only rows whose ID_ENV_TABOU is 0.
            claDataCommand oDC = _oDataObjectProvider.NewDataCommand();

            oDC.CommandText =
                "SELECT COUNT(*) FROM DATA_ENV WHERE COD_ENV_CONSOLIDATION= " + _oDataObjectProvider.SQLvalue_String(p_Cod_Env_Consolidation)
                + " and ID_ENV_TABOU = " + p_Id_Env_Tabou.ToString()
                + "";

            if (!oDC.ExecuteScalar())
            {
                f_Throw_Error(oDC.ErrorMsg, oDC.CommandText, "Exists_Cod_Env_Consolidation", "");
                return false;
            }

            // Any matching row, one or several, makes the code count as existing for that
            // ID_ENV_TABOU.
            if ((int)oDC.Result >= 1)
                return true;
            else
                return false;
        }


    }
}
