/*
 * Reads and writes links between a parent company and a subsidiary company. The constructor
 * prepares two adapters once, and every call reuses them. The detail adapter loads and saves
 * single crmd_filiale rows. The list adapter reads a parent's tyFili rows joined to partner names.
 * The other methods run one-off commands against tyFili or crmd_filiale and leave their answer in
 * _Result_Id, _Result_Count or Result_Capitalisation, which callers read after a successful call.
 * Failures either return false through f_Catch_Error or go through f_Throw_Error or a thrown
 * exception.
 */
using System.Linq;
using ReflexClient.Common;
using CalreVo.Data;

namespace ReflexClient.DataLayer
{
    public partial class claDataFiliale : claDataEntity
    {
        private claDataAdapter _DA_Filiale_List;
        private claDataAdapter _DA_Detail_Filiale;

        /// <summary>
        /// Set only by GetCapitalisation, which resets it to 0 first, so a failed call or one that
        /// finds no parent rows leaves 0.
        /// </summary>
        private int _Result_Capitalisation;

        /// <summary>
        /// Both adapters are built here, so every Fill and Update below can use them without a null
        /// check.
        /// </summary>
        public claDataFiliale(byte p_Id_env, claUserInfo p_UserInfo, claDataBaseReflex p_Base)
            : base(p_Id_env, p_UserInfo, p_Base, eSchemaTable.adlTRFiliale)
        {
            Initialize_DA_Detail_Filiale();
            Initialize_DA_Filiale_List();
        }

        public int Result_Capitalisation
        {
            get { return _Result_Capitalisation; }
        }

        private void Initialize_DA_Detail_Filiale()
        {
            var t_Filiale = new dsFiliale0.crmd_filialeDataTable();

            _DA_Detail_Filiale = _oDataObjectProvider.NewDataAdapter();
            _DA_Detail_Filiale.AddTableMappings(t_Filiale.TableName);
            // Loads at most the one crmd_filiale row whose key equals @Id_Filiale.
            _DA_Detail_Filiale.SelectText = "select id_filiale, id_relation, id_societe_filiale, id_societe_mere, pourcentage from crmd_filiale where id_filiale = @Id_Filiale";
            _DA_Detail_Filiale.AddSelectParameter("@Id_Filiale", "id_filiale", eDataType.Integer, false);
            // id_filiale is supplied only on insert and is the key of the generated write
            // commands, while the four other columns are written; BuildWriteCommands must come
            // after all these declarations.
            _DA_Detail_Filiale.AddInsertParameter(t_Filiale.id_filialeColumn, false);
            _DA_Detail_Filiale.AddWriteParameter(t_Filiale.id_relationColumn, false);
            _DA_Detail_Filiale.AddWriteParameter(t_Filiale.id_societe_filialeColumn, false);
            _DA_Detail_Filiale.AddWriteParameter(t_Filiale.id_societe_mereColumn, false);
            _DA_Detail_Filiale.AddWriteParameter(t_Filiale.pourcentageColumn, false);
            _DA_Detail_Filiale.AddWhereParameter(t_Filiale.id_filialeColumn, false);
            _DA_Detail_Filiale.BuildWriteCommands();
        }

        private void Initialize_DA_Filiale_List()
        {
            _DA_Filiale_List = _oDataObjectProvider.NewDataAdapter();

            _DA_Filiale_List.AddTableMappings("Filiale_Info");

            // Lists every tyFili row whose Id_Soc_Mere matches, with the subsidiary partner's code
            // and name; the left join keeps rows with no adlPartenaire match, which then carry
            // null code and name.
            _DA_Filiale_List.SelectText = $@"
                select 
                    fil.Id_fil
                    , prt.code_prt as code_prt
                    , prt.code_prt as code_prt
                    , prt.Nom1_prt
                    , fil.affectationActif_Fil
                    , fil.pourcentageActif_Fil ";

            _DA_Filiale_List.SelectText += $@"
                from tyFili fil
                left outer join adlPartenaire prt on fil.Id_Soc = prt.Id_prt
                where Id_Soc_Mere = @Id_Soc ";

            _DA_Filiale_List.AddTableMappings("Filiale_Info");

            // @Id_Soc has no source column because Fill_Liste_Filiale always sets its value by
            // hand before filling.
            _DA_Filiale_List.AddSelectParameter("@Id_Soc", "", eDataType.Integer, false);
        }

        public bool Fill_Detail_Filiale(dsFiliale0 ds, int p_id_Filiale)
        {
            // The adapter is shared, so the parameter is overwritten on each call; the loaded row
            // lands in ds's crmd_filiale table.
            _DA_Detail_Filiale.set_SelectParameters("@Id_Filiale", p_id_Filiale);

            if (_DA_Detail_Filiale.Fill(ds) == false)
            {
                f_Catch_Error(_DA_Detail_Filiale.ErrorMsg, "", "sLoadFilialeDetail", p_id_Filiale.ToString());
                return false;
            }

            return true;
        }

        public bool Update_Detail_Filiale(dsFiliale0 ds)
        {
            // Writes ds back through the insert and write commands built in
            // Initialize_DA_Detail_Filiale.
            if (_DA_Detail_Filiale.Update(ds) == false)
            {
                f_Catch_Error(_DA_Detail_Filiale.ErrorMsg, "", "sSaveFilialeDetail", "");
                return false;
            }

            return true;
        }

        /// <summary>
        /// Unlike the detail methods it returns nothing: a failed fill is passed to f_Throw_Error
        /// instead of producing a false result.
        /// </summary>
        public void Fill_Liste_Filiale(dsFiliale1 ds, int p_Id_Societe)
        {
            _DA_Filiale_List.set_SelectParameters("@Id_Soc", p_Id_Societe);

            if (_DA_Filiale_List.Fill(ds) == false)
            {
                f_Throw_Error(_DA_Filiale_List.ErrorMsg, "", "sLoadFilialeList", p_Id_Societe.ToString());
            }
        }

        public bool Update_Pourcentage(int p_id_filiale, byte p_value)
        {
            claDataCommand _DCmd = _oDataObjectProvider.NewDataCommand();

            // p_value is a byte, so only 0 to 255 can reach the column; for (12, 40) the text is
            // "Update tyFili Set PourcentageActif_fil = 40 where Id_fil = 12".
            _DCmd.CommandText = $"Update tyFili Set PourcentageActif_fil = {p_value.ToString()} where Id_fil = {p_id_filiale.ToString()}";

            if (_DCmd.ExecuteNonQuery() == false)
            {
                f_Catch_Error(_DCmd.ErrorMsg, "", "sUpdate Pourcentage de capital", p_id_filiale.ToString());
                return false;
            }

            return true;
        }

        public bool Remove_Filiale(int p_id_filiale)
        {
            claDataCommand _DCmd = _oDataObjectProvider.NewDataCommand();

            _DCmd.CommandText = "Delete from tyFili where Id_fil = " + p_id_filiale.ToString();

            if (_DCmd.ExecuteNonQuery() == false)
            {
                f_Catch_Error(_DCmd.ErrorMsg, "", "sDelete Filiale", p_id_filiale.ToString());
                return false;
            }

            return true;
        }

        public bool GetId_ByIdSociete(int Id_Societe_Mere, int Id_Societe_Filiale, int Id_Relation)
        {
            claDataCommand _DCmd = _oDataObjectProvider.NewDataCommand();

            _DCmd.CommandText = $@"
                Select Id_fil from tyFili 
                where Id_Soc_Mere = {Id_Societe_Mere.ToString()}
                and Id_Soc = {Id_Societe_Filiale.ToString()}
                and Id_Rel = {Id_Relation.ToString()}";

            // Results are cleared before the query so that a not-found case leaves _Result_Id at
            // its reset value, not a previous call's id.
            f_Raz_Result();

            if (_DCmd.ExecuteScalar() == false)
            {
                f_Catch_Error(_DCmd.ErrorMsg, "", "sLoad Id_Filiale", "");
                return false;
            }

            // No row for this parent, subsidiary and relation triple still counts as success;
            // callers tell absent from found through _Result_Id.
            if (_DCmd.NotFound)
            {
                return true;
            }

            _Result_Id = (int)_DCmd.Result;

            return true;
        }

        public void Count_ByIdSocieteFiliale(int id_Societe_Filiale)
        {
            claDataCommand _DCmd = _oDataObjectProvider.NewDataCommand();

            f_Raz_Result();

            // Counts the tyFili rows in which the company is the subsidiary; the count ends up in
            // _Result_Count.
            _DCmd.CommandText = $"Select count (*) from tyFili where Id_Soc = {id_Societe_Filiale.ToString()}";

            if (_DCmd.ExecuteScalar() == false)
            {
                f_Throw_Error(_DCmd.ErrorMsg, "", "sLoad Filiale", id_Societe_Filiale.ToString());
                return;
            }

            _Result_Count = (int)_DCmd.Result;
        }

        /// <summary>Nombre de filiales d'une société mère (Result_Count).</summary>
        public void Count_ByIdSocieteMere(int id_Societe_Mere)
        {
            // fa_Compter runs the parameterised count on crmd_filiale; when it returns false its
            // _ErrorMsg becomes a thrown exception, so this method never signals failure by a
            // return value.
            if (!fa_Compter("Count_ByIdSocieteMere", id_Societe_Mere.ToString(),
                "SELECT COUNT(*) FROM crmd_filiale WHERE id_societe_mere = @id_societe_mere", ("@id_societe_mere", eDataType.Integer, id_Societe_Mere)))
            {
                throw new System.Exception(_ErrorMsg);
            }
        }

        /// <summary>Part du capital d'une filiale déjà détenue par ses sociétés mères, en % (Result_Capitalisation).</summary>
        public bool GetCapitalisation(int id_Societe_Filiale)
        {
            f_Raz_Result();
            _Result_Capitalisation = 0;
            if (!fa_Lire_Valeur(out object oValeur, "GetCapitalisation", id_Societe_Filiale.ToString(),
                "SELECT SUM(pourcentage) FROM crmd_filiale WHERE id_societe_filiale = @id_societe_filiale",
                ("@id_societe_filiale", eDataType.Integer, id_Societe_Filiale))) return false;
            // SUM over no rows gives no value, which leaves 0; for two parent rows holding 30 and
            // 45 the result is 75.
            if (oValeur != null) _Result_Capitalisation = System.Convert.ToInt32(oValeur);
            return true;
        }
    }
}
