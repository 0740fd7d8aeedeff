/*
 * Reads and writes rows of the opport_prod table through three database objects that the
 * constructor builds once. A detail adapter loads and saves one row by id, a list adapter loads
 * every row of one opportunity sorted by ordre, and a reusable command rewrites a single row's
 * ordre. Most methods report failure through f_Catch_Error and a false return, while the list fill
 * calls f_Throw_Error instead.
 */
using ReflexClient.Common;
using CalreVo.Data;

namespace ReflexClient.DataLayer
{
    public partial class claDataOpportProd : claDataAccess4
    {
        /// <summary>
        /// List adapter: fills a dsOpportProd1 with the rows of one opportunity.
        /// </summary>
        private claDataAdapter oAG_SelectData;
        /// <summary>
        /// Detail adapter: selects one row by id_opport_prod and carries the insert and update
        /// commands used by Update_Detail_opport_prod.
        /// </summary>
        private claDataAdapter oAG_UpdateData;
        /// <summary>
        /// Shared ordre update command, reused by every Update_Ordre call.
        /// </summary>
        private claDataCommand oCM_Write;

        public claDataOpportProd(byte p_Id_env, claDataBaseReflex p_Base)
            : base(p_Id_env, p_Base)
        {
            // Each initializer assigns one field that the public methods use, so all three must
            // run here before any of them is called.
            InitializeComponent();
            InitializeSelectData();
            InitializeWriteCommand();
        }
        
        /// <summary>
        /// BuildWriteCommands is called last so that the write, insert and where parameters
        /// registered before it are available to it.
        /// </summary>
        private void InitializeComponent()
        {
            this.oAG_UpdateData = this._oDataObjectProvider.NewDataAdapter();
            this.oAG_UpdateData.AddTableMappings("opport_prod");
            this.oAG_UpdateData.AddSelectParameter("@id_opport_prod", "id_opport_prod", eDataType.Decimal, false);
            this.oAG_UpdateData.SelectText = "SELECT id_opport_prod, id_opport, id_product, valeur1, commentaire, valeur2, valeur3, ordre FROM opport_prod WHERE id_opport_prod = @id_opport_prod";
            this.oAG_UpdateData.AddWriteParameter("@id_product", "id_product", eDataType.Bigint, false);
            this.oAG_UpdateData.AddWriteParameter("@valeur1", "valeur1", eDataType.Integer, false);
            this.oAG_UpdateData.AddWriteParameter("@commentaire", "commentaire", eDataType.Text, false);
            this.oAG_UpdateData.AddWriteParameter("@valeur2", "valeur2", eDataType.Integer, false);
            this.oAG_UpdateData.AddWriteParameter("@valeur3", "valeur3", eDataType.Date, false);
            this.oAG_UpdateData.AddInsertParameter("@id_opport_prod", "id_opport_prod", eDataType.Decimal, false);
            this.oAG_UpdateData.AddInsertParameter("@id_opport", "id_opport", eDataType.Decimal, false);
            this.oAG_UpdateData.AddInsertParameter("@ordre", "ordre", eDataType.Integer, false);
            this.oAG_UpdateData.AddWhereParameter("@id_opport_prod", "id_opport_prod", eDataType.Decimal, false);
            this.oAG_UpdateData.BuildWriteCommands();
        }

        private void InitializeSelectData()
        {
            this.oAG_SelectData = this._oDataObjectProvider.NewFillAdapter();
            this.oAG_SelectData.AddTableMappings("opport_prod");
            // Returns fewer columns than the detail query (no valeur1 to valeur3), sorted by
            // ordre.
            this.oAG_SelectData.SelectText = "SELECT id_opport_prod, id_opport, id_product, commentaire, ordre FROM opport_prod WHERE id_opport = @id_opport ORDER BY ordre";
            this.oAG_SelectData.AddSelectParameter("@id_opport", "id_opport", eDataType.Decimal, false);
        }

        private void InitializeWriteCommand()
        {
            this.oCM_Write = this._oDataObjectProvider.NewDataCommand();
            this.oCM_Write.CommandText = "UPDATE opport_prod SET ordre = @ordre WHERE id_opport_prod = @id_opport_prod";
            this.oCM_Write.AddParameter("@id_opport_prod", "id_opport_prod", eDataType.Decimal, false);
            this.oCM_Write.AddParameter("@ordre", "ordre", eDataType.Integer, false);
        }

        public bool Fill_Detail_opport_prod(dsOpportProd0 ds, int p_id_opport_prod)
        {
            this.oAG_UpdateData.set_SelectParameters("@id_opport_prod", p_id_opport_prod);
            if (!this.oAG_UpdateData.Fill(ds))
            {
                this.f_Catch_Error(this.oAG_UpdateData.ErrorMsg, this.oAG_UpdateData.SelectText, "Fill_Detail_opport_prod", p_id_opport_prod.ToString());
                return false;
            }
            return true;
        }

        public bool Update_Detail_opport_prod(dsOpportProd0 ds)
        {
            if (!this.oAG_UpdateData.Update(ds))
            {
                this.f_Catch_Error(this.oAG_UpdateData.ErrorMsg, "", "Update_Detail_opport_prod", "");
                return false;
            }
            return true;
        }

        public void Fill_Liste_opport_prod(dsOpportProd1 ds, int p_id_opport)
        {
            this.oAG_SelectData.set_SelectParameters("@id_opport", p_id_opport);
            // Unlike the other methods, failure here goes to f_Throw_Error and nothing is returned
            // to the caller.
            if (!this.oAG_SelectData.Fill(ds))
                this.f_Throw_Error(this.oAG_SelectData.ErrorMsg, this.oAG_SelectData.SelectText, "Fill_Liste_opport_prod", p_id_opport.ToString());
        }

        public bool Remove_opport_prod(int p_id_opport_prod)
        {
            claDataCommand oCM_Write = this._oDataObjectProvider.NewDataCommand();
            // A new command is built on each call; this local shadows the field oCM_Write, so the
            // shared ordre command is not touched.
            oCM_Write.CommandText = "DELETE FROM opport_prod WHERE id_opport_prod = " + p_id_opport_prod.ToString();
            if (!oCM_Write.ExecuteNonQuery())
            {
                this.f_Catch_Error(oCM_Write.ErrorMsg, "", "Remove_opport_prod", p_id_opport_prod.ToString());
                return false;
            }
            return true;
        }

        public bool Update_Ordre(int p_id_opport_prod, int p_Ordre)
        {
            // Both parameters are set again on each call, overwriting the previous call's values
            // on the shared command.
            this.oCM_Write.set_Parameters("@id_opport_prod", p_id_opport_prod);
            this.oCM_Write.set_Parameters("@ordre", p_Ordre);
            if (!this.oCM_Write.ExecuteNonQuery())
            {
                this.f_Catch_Error(this.oCM_Write.ErrorMsg, this.oCM_Write.CommandText, "Update_Ordre", p_id_opport_prod.ToString());
                return false;
            }
            return true;
        }

        /// <summary>Valeurs d'une nouvelle ligne produit d'opportunité de l'environnement.</summary>
        public void Init_Row_Opport_prod(dsOpportProd0.crmd_opport_prodRow Row)
        {
            // Only the environment id comes from this instance; the id and link columns all start
            // at 0.
            Row.id_env = _Id_env;
            Row.id_opport_prod = 0;
            Row.id_opport = 0;
            Row.id_produit_serv = 0;
            Row.ordre_interet = 0;
        }
    }
}
