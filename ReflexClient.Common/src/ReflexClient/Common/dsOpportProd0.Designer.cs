#pragma warning disable 1591
// Generated from the parts' uses of dsOpportProd0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsOpportProd0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsOpportProd0 : global::System.Data.DataSet {
        
        private crmd_opport_prodDataTable tablecrmd_opport_prod;
        
        public dsOpportProd0() {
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
            dsOpportProd0 cln = ((dsOpportProd0)(base.Clone()));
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
            this.DataSetName = "dsOpportProd0";
            this.EnforceConstraints = true;
            this.tablecrmd_opport_prod = new crmd_opport_prodDataTable();
            base.Tables.Add(this.tablecrmd_opport_prod);
        }
        
        public delegate void crmd_opport_prodRowChangeEventHandler(object sender, crmd_opport_prodRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_opport_prodDataTable : global::System.Data.TypedTableBase<crmd_opport_prodRow> {

            private global::System.Data.DataColumn columnid_env;

            public global::System.Data.DataColumn id_envColumn {
                get {
                    return this.columnid_env;
                }
            }
            
            private global::System.Data.DataColumn columnid_opport;
            
            private global::System.Data.DataColumn columnid_opport_prod;
            
            private global::System.Data.DataColumn columnid_produit_serv;
            
            private global::System.Data.DataColumn columnordre_interet;
            
            public crmd_opport_prodDataTable() {
                this.TableName = "crmd_opport_prod";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_opportColumn {
                get {
                    return this.columnid_opport;
                }
            }
            
            public global::System.Data.DataColumn id_opport_prodColumn {
                get {
                    return this.columnid_opport_prod;
                }
            }
            
            public global::System.Data.DataColumn id_produit_servColumn {
                get {
                    return this.columnid_produit_serv;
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
                this.columnid_opport = base.Columns["id_opport"];
                this.columnid_opport_prod = base.Columns["id_opport_prod"];
                this.columnid_produit_serv = base.Columns["id_produit_serv"];
                this.columnordre_interet = base.Columns["ordre_interet"];
                this.columnid_env = base.Columns["id_env"];
            }
            
            private void InitClass() {
                this.columnid_opport = new global::System.Data.DataColumn("id_opport", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_opport);
                this.columnid_opport_prod = new global::System.Data.DataColumn("id_opport_prod", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_opport_prod);
                this.columnid_produit_serv = new global::System.Data.DataColumn("id_produit_serv", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_produit_serv);
                this.columnordre_interet = new global::System.Data.DataColumn("ordre_interet", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnordre_interet);
                this.columnid_env = new global::System.Data.DataColumn("id_env", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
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

            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_opport_prod.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmd_opport_prod\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_prod.id_envColumn] = value;
                }
            }
            
            private crmd_opport_prodDataTable tablecrmd_opport_prod;
            
            internal crmd_opport_prodRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_opport_prod = ((crmd_opport_prodDataTable)(this.Table));
            }
            
            public int id_opport {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_prod.id_opportColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_opport\' in table \'crmd_opport_prod\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_prod.id_opportColumn] = value;
                }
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
            
            public int id_produit_serv {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_prod.id_produit_servColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_produit_serv\' in table \'crmd_opport_prod\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_prod.id_produit_servColumn] = value;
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
