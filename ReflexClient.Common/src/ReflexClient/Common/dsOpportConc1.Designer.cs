#pragma warning disable 1591
// Generated from the parts' uses of dsOpportConc1.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsOpportConc1")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsOpportConc1 : global::System.Data.DataSet {
        
        private crmd_opport_concDataTable tablecrmd_opport_conc;
        
        public dsOpportConc1() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_opport_concDataTable crmd_opport_conc {
            get {
                return this.tablecrmd_opport_conc;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsOpportConc1 cln = ((dsOpportConc1)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmd_opport_conc = ((crmd_opport_concDataTable)(base.Tables["crmd_opport_conc"]));
            if ((this.tablecrmd_opport_conc != null)) {
                this.tablecrmd_opport_conc.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsOpportConc1";
            this.EnforceConstraints = true;
            this.tablecrmd_opport_conc = new crmd_opport_concDataTable();
            base.Tables.Add(this.tablecrmd_opport_conc);
        }
        
        public delegate void crmd_opport_concRowChangeEventHandler(object sender, crmd_opport_concRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_opport_concDataTable : global::System.Data.TypedTableBase<crmd_opport_concRow> {
            
            private global::System.Data.DataColumn columnid_opport_conc;
            
            private global::System.Data.DataColumn columnlib_societe;
            
            private global::System.Data.DataColumn columnmemo_conc;
            
            public crmd_opport_concDataTable() {
                this.TableName = "crmd_opport_conc";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_opport_concColumn {
                get {
                    return this.columnid_opport_conc;
                }
            }
            
            public global::System.Data.DataColumn lib_societeColumn {
                get {
                    return this.columnlib_societe;
                }
            }
            
            public global::System.Data.DataColumn memo_concColumn {
                get {
                    return this.columnmemo_conc;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmd_opport_concRow this[int index] {
                get {
                    return ((crmd_opport_concRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_opport_concRow(crmd_opport_concRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_opport_concRow Newcrmd_opport_concRow() {
                return ((crmd_opport_concRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_opport_concDataTable cln = ((crmd_opport_concDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_opport_concDataTable();
            }
            
            internal void InitVars() {
                this.columnid_opport_conc = base.Columns["id_opport_conc"];
                this.columnlib_societe = base.Columns["lib_societe"];
                this.columnmemo_conc = base.Columns["memo_conc"];
            }
            
            private void InitClass() {
                this.columnid_opport_conc = new global::System.Data.DataColumn("id_opport_conc", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_opport_conc);
                this.columnlib_societe = new global::System.Data.DataColumn("lib_societe", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_societe);
                this.columnmemo_conc = new global::System.Data.DataColumn("memo_conc", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmemo_conc);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_opport_concRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmd_opport_concRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_opport_concRow : global::System.Data.DataRow {
            
            private crmd_opport_concDataTable tablecrmd_opport_conc;
            
            internal crmd_opport_concRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_opport_conc = ((crmd_opport_concDataTable)(this.Table));
            }
            
            public int id_opport_conc {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_conc.id_opport_concColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_opport_conc\' in table \'crmd_opport_conc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_conc.id_opport_concColumn] = value;
                }
            }
            
            public string lib_societe {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_opport_conc.lib_societeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_societe\' in table \'crmd_opport_conc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_conc.lib_societeColumn] = value;
                }
            }
            
            public string memo_conc {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_opport_conc.memo_concColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'memo_conc\' in table \'crmd_opport_conc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_conc.memo_concColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_opport_concRowChangeEvent : global::System.EventArgs {
            
            private crmd_opport_concRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_opport_concRowChangeEvent(crmd_opport_concRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_opport_concRow Row {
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
