#pragma warning disable 1591
// Generated from the parts' uses of dsEnv0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsEnv0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsEnv0 : global::System.Data.DataSet {
        
        private crmp_envDataTable tablecrmp_env;
        
        public dsEnv0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_envDataTable crmp_env {
            get {
                return this.tablecrmp_env;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsEnv0 cln = ((dsEnv0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmp_env = ((crmp_envDataTable)(base.Tables["crmp_env"]));
            if ((this.tablecrmp_env != null)) {
                this.tablecrmp_env.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsEnv0";
            this.EnforceConstraints = true;
            this.tablecrmp_env = new crmp_envDataTable();
            base.Tables.Add(this.tablecrmp_env);
        }
        
        public delegate void crmp_envRowChangeEventHandler(object sender, crmp_envRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmp_envDataTable : global::System.Data.TypedTableBase<crmp_envRow> {

            private global::System.Data.DataColumn columnnum_ordre;

            public global::System.Data.DataColumn num_ordreColumn {
                get {
                    return this.columnnum_ordre;
                }
            }

            private global::System.Data.DataColumn columnannule;

            public global::System.Data.DataColumn annuleColumn {
                get {
                    return this.columnannule;
                }
            }
            
            private global::System.Data.DataColumn columncod_env_consolidation;
            
            private global::System.Data.DataColumn columncod_erp;
            
            private global::System.Data.DataColumn columnid_env;
            
            private global::System.Data.DataColumn columnlib_env;
            
            public crmp_envDataTable() {
                this.TableName = "crmp_env";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn cod_env_consolidationColumn {
                get {
                    return this.columncod_env_consolidation;
                }
            }
            
            public global::System.Data.DataColumn cod_erpColumn {
                get {
                    return this.columncod_erp;
                }
            }
            
            public global::System.Data.DataColumn id_envColumn {
                get {
                    return this.columnid_env;
                }
            }
            
            public global::System.Data.DataColumn lib_envColumn {
                get {
                    return this.columnlib_env;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmp_envRow this[int index] {
                get {
                    return ((crmp_envRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_envRow(crmp_envRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_envRow Newcrmp_envRow() {
                return ((crmp_envRow)(this.NewRow()));
            }
            
            public crmp_envRow FindByid_env(byte id_env) {
                return ((crmp_envRow)(this.Rows.Find(new object[] {
                            id_env})));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_envDataTable cln = ((crmp_envDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_envDataTable();
            }
            
            internal void InitVars() {
                this.columncod_env_consolidation = base.Columns["cod_env_consolidation"];
                this.columncod_erp = base.Columns["cod_erp"];
                this.columnid_env = base.Columns["id_env"];
                this.columnlib_env = base.Columns["lib_env"];
                this.columnnum_ordre = base.Columns["num_ordre"];
                this.columnannule = base.Columns["annule"];
            }
            
            private void InitClass() {
                this.columncod_env_consolidation = new global::System.Data.DataColumn("cod_env_consolidation", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncod_env_consolidation);
                this.columncod_erp = new global::System.Data.DataColumn("cod_erp", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncod_erp);
                this.columnid_env = new global::System.Data.DataColumn("id_env", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
                this.columnlib_env = new global::System.Data.DataColumn("lib_env", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_env);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnid_env}, true));
                this.columnid_env.AllowDBNull = false;
                this.columnnum_ordre = new global::System.Data.DataColumn("num_ordre", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnum_ordre);
                this.columnannule = new global::System.Data.DataColumn("annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannule);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmp_envRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_envRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmp_envRow : global::System.Data.DataRow {

            public byte num_ordre {
                get {
                    try {
                        return ((byte)(this[this.tablecrmp_env.num_ordreColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'num_ordre\' in table \'crmp_env\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_env.num_ordreColumn] = value;
                }
            }

            public bool annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmp_env.annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annule\' in table \'crmp_env\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_env.annuleColumn] = value;
                }
            }

            public bool Iscod_erpNull() {
                return this.IsNull(this.tablecrmp_env.cod_erpColumn);
            }

            public void Setcod_erpNull() {
                this[this.tablecrmp_env.cod_erpColumn] = global::System.Convert.DBNull;
            }
            
            private crmp_envDataTable tablecrmp_env;
            
            internal crmp_envRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_env = ((crmp_envDataTable)(this.Table));
            }
            
            public string cod_env_consolidation {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_env.cod_env_consolidationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_env_consolidation\' in table \'crmp_env\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_env.cod_env_consolidationColumn] = value;
                }
            }
            
            public string cod_erp {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_env.cod_erpColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_erp\' in table \'crmp_env\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_env.cod_erpColumn] = value;
                }
            }
            
            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmp_env.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmp_env\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_env.id_envColumn] = value;
                }
            }
            
            public string lib_env {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_env.lib_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_env\' in table \'crmp_env\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_env.lib_envColumn] = value;
                }
            }
            
            public bool Iscod_env_consolidationNull() {
                return this.IsNull(this.tablecrmp_env.cod_env_consolidationColumn);
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmp_envRowChangeEvent : global::System.EventArgs {
            
            private crmp_envRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmp_envRowChangeEvent(crmp_envRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmp_envRow Row {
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
