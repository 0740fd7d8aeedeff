#pragma warning disable 1591
// Generated from the parts' uses of dsCategorieMem0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsCategorieMem0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsCategorieMem0 : global::System.Data.DataSet {
        
        private crmp_categorie_memDataTable tablecrmp_categorie_mem;
        
        public dsCategorieMem0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_categorie_memDataTable crmp_categorie_mem {
            get {
                return this.tablecrmp_categorie_mem;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsCategorieMem0 cln = ((dsCategorieMem0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmp_categorie_mem = ((crmp_categorie_memDataTable)(base.Tables["crmp_categorie_mem"]));
            if ((this.tablecrmp_categorie_mem != null)) {
                this.tablecrmp_categorie_mem.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsCategorieMem0";
            this.EnforceConstraints = true;
            this.tablecrmp_categorie_mem = new crmp_categorie_memDataTable();
            base.Tables.Add(this.tablecrmp_categorie_mem);
        }
        
        public delegate void crmp_categorie_memRowChangeEventHandler(object sender, crmp_categorie_memRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmp_categorie_memDataTable : global::System.Data.TypedTableBase<crmp_categorie_memRow> {
            
            private global::System.Data.DataColumn columnannule;
            
            private global::System.Data.DataColumn columncode_couleur;
            
            private global::System.Data.DataColumn columnid_categorie_memo;
            
            private global::System.Data.DataColumn columnid_env;
            
            private global::System.Data.DataColumn columnlib_categorie_memo;
            
            private global::System.Data.DataColumn columnnum_ordre;
            
            public crmp_categorie_memDataTable() {
                this.TableName = "crmp_categorie_mem";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn annuleColumn {
                get {
                    return this.columnannule;
                }
            }
            
            public global::System.Data.DataColumn code_couleurColumn {
                get {
                    return this.columncode_couleur;
                }
            }
            
            public global::System.Data.DataColumn id_categorie_memoColumn {
                get {
                    return this.columnid_categorie_memo;
                }
            }
            
            public global::System.Data.DataColumn id_envColumn {
                get {
                    return this.columnid_env;
                }
            }
            
            public global::System.Data.DataColumn lib_categorie_memoColumn {
                get {
                    return this.columnlib_categorie_memo;
                }
            }
            
            public global::System.Data.DataColumn num_ordreColumn {
                get {
                    return this.columnnum_ordre;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmp_categorie_memRow this[int index] {
                get {
                    return ((crmp_categorie_memRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_categorie_memRow(crmp_categorie_memRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_categorie_memRow Newcrmp_categorie_memRow() {
                return ((crmp_categorie_memRow)(this.NewRow()));
            }
            
            public crmp_categorie_memRow FindByid_categorie_memo(int id_categorie_memo) {
                return ((crmp_categorie_memRow)(this.Rows.Find(new object[] {
                            id_categorie_memo})));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_categorie_memDataTable cln = ((crmp_categorie_memDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_categorie_memDataTable();
            }
            
            internal void InitVars() {
                this.columnannule = base.Columns["annule"];
                this.columncode_couleur = base.Columns["code_couleur"];
                this.columnid_categorie_memo = base.Columns["id_categorie_memo"];
                this.columnid_env = base.Columns["id_env"];
                this.columnlib_categorie_memo = base.Columns["lib_categorie_memo"];
                this.columnnum_ordre = base.Columns["num_ordre"];
            }
            
            private void InitClass() {
                this.columnannule = new global::System.Data.DataColumn("annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannule);
                this.columncode_couleur = new global::System.Data.DataColumn("code_couleur", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncode_couleur);
                this.columnid_categorie_memo = new global::System.Data.DataColumn("id_categorie_memo", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_categorie_memo);
                this.columnid_env = new global::System.Data.DataColumn("id_env", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
                this.columnlib_categorie_memo = new global::System.Data.DataColumn("lib_categorie_memo", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_categorie_memo);
                this.columnnum_ordre = new global::System.Data.DataColumn("num_ordre", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnum_ordre);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnid_categorie_memo}, true));
                this.columnid_categorie_memo.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmp_categorie_memRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_categorie_memRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmp_categorie_memRow : global::System.Data.DataRow {
            
            private crmp_categorie_memDataTable tablecrmp_categorie_mem;
            
            internal crmp_categorie_memRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_categorie_mem = ((crmp_categorie_memDataTable)(this.Table));
            }
            
            public bool annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmp_categorie_mem.annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annule\' in table \'crmp_categorie_mem\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_categorie_mem.annuleColumn] = value;
                }
            }
            
            public int code_couleur {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_categorie_mem.code_couleurColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'code_couleur\' in table \'crmp_categorie_mem\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_categorie_mem.code_couleurColumn] = value;
                }
            }
            
            public int id_categorie_memo {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_categorie_mem.id_categorie_memoColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_categorie_memo\' in table \'crmp_categorie_mem\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_categorie_mem.id_categorie_memoColumn] = value;
                }
            }
            
            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmp_categorie_mem.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmp_categorie_mem\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_categorie_mem.id_envColumn] = value;
                }
            }
            
            public string lib_categorie_memo {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_categorie_mem.lib_categorie_memoColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_categorie_memo\' in table \'crmp_categorie_mem\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_categorie_mem.lib_categorie_memoColumn] = value;
                }
            }
            
            public int num_ordre {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_categorie_mem.num_ordreColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'num_ordre\' in table \'crmp_categorie_mem\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_categorie_mem.num_ordreColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmp_categorie_memRowChangeEvent : global::System.EventArgs {
            
            private crmp_categorie_memRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmp_categorie_memRowChangeEvent(crmp_categorie_memRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmp_categorie_memRow Row {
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
