#pragma warning disable 1591
// Generated from the parts' uses of dsOpportProd1.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsOpportProd1")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsOpportProd1 : global::System.Data.DataSet {
        
        private crmd_opport_prodDataTable tablecrmd_opport_prod;
        
        public dsOpportProd1() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_opport_prodDataTable crmd_opport_prod {
            get {
                return this.tablecrmd_opport_prod;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsOpportProd1 cln = ((dsOpportProd1)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmd_opport_prod = ((crmd_opport_prodDataTable)(base.Tables["crmd_opport_prod"]));
            if ((this.tablecrmd_opport_prod != null)) {
                this.tablecrmd_opport_prod.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsOpportProd1";
            this.EnforceConstraints = true;
            this.tablecrmd_opport_prod = new crmd_opport_prodDataTable();
            base.Tables.Add(this.tablecrmd_opport_prod);
        }
        
        public delegate void crmd_opport_prodRowChangeEventHandler(object sender, crmd_opport_prodRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_opport_prodDataTable : global::System.Data.TypedTableBase<crmd_opport_prodRow> {

            private global::System.Data.DataColumn columnlib_produit_serv;

            public global::System.Data.DataColumn lib_produit_servColumn {
                get {
                    return this.columnlib_produit_serv;
                }
            }
            
            private global::System.Data.DataColumn columnid_opport_prod;
            
            private global::System.Data.DataColumn columnmemo_prod;
            
            private global::System.Data.DataColumn columnordre_interet;
            
            public crmd_opport_prodDataTable() {
                this.TableName = "crmd_opport_prod";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_opport_prodColumn {
                get {
                    return this.columnid_opport_prod;
                }
            }
            
            public global::System.Data.DataColumn memo_prodColumn {
                get {
                    return this.columnmemo_prod;
                }
            }
            
            public global::System.Data.DataColumn ordre_interetColumn {
                get {
                    return this.columnordre_interet;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmd_opport_prodRow this[int index] {
                get {
                    return ((crmd_opport_prodRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_opport_prodRow(crmd_opport_prodRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_opport_prodRow Newcrmd_opport_prodRow() {
                return ((crmd_opport_prodRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_opport_prodDataTable cln = ((crmd_opport_prodDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_opport_prodDataTable();
            }
            
            internal void InitVars() {
                this.columnid_opport_prod = base.Columns["id_opport_prod"];
                this.columnmemo_prod = base.Columns["memo_prod"];
                this.columnordre_interet = base.Columns["ordre_interet"];
                this.columnlib_produit_serv = base.Columns["lib_produit_serv"];
            }
            
            private void InitClass() {
                this.columnid_opport_prod = new global::System.Data.DataColumn("id_opport_prod", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_opport_prod);
                this.columnmemo_prod = new global::System.Data.DataColumn("memo_prod", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmemo_prod);
                this.columnordre_interet = new global::System.Data.DataColumn("ordre_interet", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnordre_interet);
                this.columnlib_produit_serv = new global::System.Data.DataColumn("lib_produit_serv", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_produit_serv);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_opport_prodRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmd_opport_prodRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_opport_prodRow : global::System.Data.DataRow {

            public string lib_produit_serv {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_opport_prod.lib_produit_servColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_produit_serv\' in table \'crmd_opport_prod\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_prod.lib_produit_servColumn] = value;
                }
            }
            
            private crmd_opport_prodDataTable tablecrmd_opport_prod;
            
            internal crmd_opport_prodRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_opport_prod = ((crmd_opport_prodDataTable)(this.Table));
            }
            
            public int id_opport_prod {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_prod.id_opport_prodColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_opport_prod\' in table \'crmd_opport_prod\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_prod.id_opport_prodColumn] = value;
                }
            }
            
            public string memo_prod {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_opport_prod.memo_prodColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'memo_prod\' in table \'crmd_opport_prod\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_prod.memo_prodColumn] = value;
                }
            }
            
            public int ordre_interet {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_prod.ordre_interetColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ordre_interet\' in table \'crmd_opport_prod\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_prod.ordre_interetColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_opport_prodRowChangeEvent : global::System.EventArgs {
            
            private crmd_opport_prodRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_opport_prodRowChangeEvent(crmd_opport_prodRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_opport_prodRow Row {
                get {
                    return this.eventRow;
                }
            }
            
            public global::System.Data.DataRowAction Action {
                get {
                    return this.eventAction;
                }
            }
        }
        
    }
}
#pragma warning restore 1591
