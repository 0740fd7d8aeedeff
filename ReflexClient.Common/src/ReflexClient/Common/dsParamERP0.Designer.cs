#pragma warning disable 1591
// Generated from the parts' uses of dsParamERP0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsParamERP0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsParamERP0 : global::System.Data.DataSet {
        
        private param_erpDataTable tableparam_erp;
        
        public dsParamERP0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public param_erpDataTable param_erp {
            get {
                return this.tableparam_erp;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsParamERP0 cln = ((dsParamERP0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tableparam_erp = ((param_erpDataTable)(base.Tables["param_erp"]));
            if ((this.tableparam_erp != null)) {
                this.tableparam_erp.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsParamERP0";
            this.EnforceConstraints = true;
            this.tableparam_erp = new param_erpDataTable();
            base.Tables.Add(this.tableparam_erp);
        }
        
        public delegate void param_erpRowChangeEventHandler(object sender, param_erpRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class param_erpDataTable : global::System.Data.TypedTableBase<param_erpRow> {
            
            private global::System.Data.DataColumn columncod_param_erp;
            
            private global::System.Data.DataColumn columnlib_param_erp;
            
            public param_erpDataTable() {
                this.TableName = "param_erp";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn cod_param_erpColumn {
                get {
                    return this.columncod_param_erp;
                }
            }
            
            public global::System.Data.DataColumn lib_param_erpColumn {
                get {
                    return this.columnlib_param_erp;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public param_erpRow this[int index] {
                get {
                    return ((param_erpRow)(this.Rows[index]));
                }
            }
            
            public void Addparam_erpRow(param_erpRow row) {
                this.Rows.Add(row);
            }
            
            public param_erpRow Newparam_erpRow() {
                return ((param_erpRow)(this.NewRow()));
            }
            
            public void Removeparam_erpRow(param_erpRow row) {
                this.Rows.Remove(row);
            }
            
            public param_erpRow FindBycod_param_erp(string cod_param_erp) {
                return ((param_erpRow)(this.Rows.Find(new object[] {
                            cod_param_erp})));
            }
            
            public override global::System.Data.DataTable Clone() {
                param_erpDataTable cln = ((param_erpDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new param_erpDataTable();
            }
            
            internal void InitVars() {
                this.columncod_param_erp = base.Columns["cod_param_erp"];
                this.columnlib_param_erp = base.Columns["lib_param_erp"];
            }
            
            private void InitClass() {
                this.columncod_param_erp = new global::System.Data.DataColumn("cod_param_erp", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncod_param_erp);
                this.columnlib_param_erp = new global::System.Data.DataColumn("lib_param_erp", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_param_erp);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columncod_param_erp}, true));
                this.columncod_param_erp.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new param_erpRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(param_erpRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class param_erpRow : global::System.Data.DataRow {
            
            private param_erpDataTable tableparam_erp;
            
            internal param_erpRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tableparam_erp = ((param_erpDataTable)(this.Table));
            }
            
            public string cod_param_erp {
                get {
                    try {
                        return ((string)(this[this.tableparam_erp.cod_param_erpColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_param_erp\' in table \'param_erp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tableparam_erp.cod_param_erpColumn] = value;
                }
            }
            
            public string lib_param_erp {
                get {
                    try {
                        return ((string)(this[this.tableparam_erp.lib_param_erpColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_param_erp\' in table \'param_erp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tableparam_erp.lib_param_erpColumn] = value;
                }
            }
            
            public bool Islib_param_erpNull() {
                return this.IsNull(this.tableparam_erp.lib_param_erpColumn);
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class param_erpRowChangeEvent : global::System.EventArgs {
            
            private param_erpRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public param_erpRowChangeEvent(param_erpRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public param_erpRow Row {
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
