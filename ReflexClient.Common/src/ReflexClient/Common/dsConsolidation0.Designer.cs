#pragma warning disable 1591
// Generated from the parts' uses of dsConsolidation0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsConsolidation0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsConsolidation0 : global::System.Data.DataSet {
        
        private crmks_consolidationDataTable tablecrmks_consolidation;
        
        public dsConsolidation0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmks_consolidationDataTable crmks_consolidation {
            get {
                return this.tablecrmks_consolidation;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsConsolidation0 cln = ((dsConsolidation0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmks_consolidation = ((crmks_consolidationDataTable)(base.Tables["crmks_consolidation"]));
            if ((this.tablecrmks_consolidation != null)) {
                this.tablecrmks_consolidation.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsConsolidation0";
            this.EnforceConstraints = true;
            this.tablecrmks_consolidation = new crmks_consolidationDataTable();
            base.Tables.Add(this.tablecrmks_consolidation);
        }
        
        public delegate void crmks_consolidationRowChangeEventHandler(object sender, crmks_consolidationRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmks_consolidationDataTable : global::System.Data.TypedTableBase<crmks_consolidationRow> {
            
            private global::System.Data.DataColumn columncod_consolidation;
            
            private global::System.Data.DataColumn columncod_parent_source;
            
            private global::System.Data.DataColumn columncod_source;
            
            private global::System.Data.DataColumn columnid_env_source;
            
            private global::System.Data.DataColumn columnid_table;
            
            private global::System.Data.DataColumn columnlib_consolidation;
            
            private global::System.Data.DataColumn columncod_env_consolidation;
            
            public crmks_consolidationDataTable() {
                this.TableName = "crmks_consolidation";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn cod_consolidationColumn {
                get {
                    return this.columncod_consolidation;
                }
            }
            
            public global::System.Data.DataColumn cod_parent_sourceColumn {
                get {
                    return this.columncod_parent_source;
                }
            }
            
            public global::System.Data.DataColumn cod_sourceColumn {
                get {
                    return this.columncod_source;
                }
            }
            
            public global::System.Data.DataColumn id_env_sourceColumn {
                get {
                    return this.columnid_env_source;
                }
            }
            
            public global::System.Data.DataColumn id_tableColumn {
                get {
                    return this.columnid_table;
                }
            }
            
            public global::System.Data.DataColumn lib_consolidationColumn {
                get {
                    return this.columnlib_consolidation;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmks_consolidationRow this[int index] {
                get {
                    return ((crmks_consolidationRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmks_consolidationRow(crmks_consolidationRow row) {
                this.Rows.Add(row);
            }
            
            public crmks_consolidationRow Newcrmks_consolidationRow() {
                return ((crmks_consolidationRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmks_consolidationDataTable cln = ((crmks_consolidationDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmks_consolidationDataTable();
            }
            
            internal void InitVars() {
                this.columncod_consolidation = base.Columns["cod_consolidation"];
                this.columncod_parent_source = base.Columns["cod_parent_source"];
                this.columncod_source = base.Columns["cod_source"];
                this.columnid_env_source = base.Columns["id_env_source"];
                this.columnid_table = base.Columns["id_table"];
                this.columnlib_consolidation = base.Columns["lib_consolidation"];
                this.columncod_env_consolidation = base.Columns["cod_env_consolidation"];
            }
            
            private void InitClass() {
                this.columncod_consolidation = new global::System.Data.DataColumn("cod_consolidation", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncod_consolidation);
                this.columncod_parent_source = new global::System.Data.DataColumn("cod_parent_source", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncod_parent_source);
                this.columncod_source = new global::System.Data.DataColumn("cod_source", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncod_source);
                this.columnid_env_source = new global::System.Data.DataColumn("id_env_source", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env_source);
                this.columnid_table = new global::System.Data.DataColumn("id_table", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_table);
                this.columnlib_consolidation = new global::System.Data.DataColumn("lib_consolidation", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_consolidation);
                this.columncod_env_consolidation = new global::System.Data.DataColumn("cod_env_consolidation", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncod_env_consolidation);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmks_consolidationRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmks_consolidationRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmks_consolidationRow : global::System.Data.DataRow {
            
            private crmks_consolidationDataTable tablecrmks_consolidation;
            
            internal crmks_consolidationRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmks_consolidation = ((crmks_consolidationDataTable)(this.Table));
            }
            
            public string cod_consolidation {
                get {
                    try {
                        return ((string)(this[this.tablecrmks_consolidation.cod_consolidationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_consolidation\' in table \'crmks_consolidation\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmks_consolidation.cod_consolidationColumn] = value;
                }
            }
            
            public string cod_parent_source {
                get {
                    try {
                        return ((string)(this[this.tablecrmks_consolidation.cod_parent_sourceColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_parent_source\' in table \'crmks_consolidation\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmks_consolidation.cod_parent_sourceColumn] = value;
                }
            }
            
            public string cod_source {
                get {
                    try {
                        return ((string)(this[this.tablecrmks_consolidation.cod_sourceColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_source\' in table \'crmks_consolidation\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmks_consolidation.cod_sourceColumn] = value;
                }
            }
            
            public int id_env_source {
                get {
                    try {
                        return ((int)(this[this.tablecrmks_consolidation.id_env_sourceColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env_source\' in table \'crmks_consolidation\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmks_consolidation.id_env_sourceColumn] = value;
                }
            }
            
            public short id_table {
                get {
                    try {
                        return ((short)(this[this.tablecrmks_consolidation.id_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_table\' in table \'crmks_consolidation\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmks_consolidation.id_tableColumn] = value;
                }
            }
            
            public string lib_consolidation {
                get {
                    try {
                        return ((string)(this[this.tablecrmks_consolidation.lib_consolidationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_consolidation\' in table \'crmks_consolidation\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmks_consolidation.lib_consolidationColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmks_consolidationRowChangeEvent : global::System.EventArgs {
            
            private crmks_consolidationRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmks_consolidationRowChangeEvent(crmks_consolidationRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmks_consolidationRow Row {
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
