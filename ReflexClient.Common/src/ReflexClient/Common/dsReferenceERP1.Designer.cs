#pragma warning disable 1591
// Generated from the parts' uses of dsReferenceERP1.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsReferenceERP1")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsReferenceERP1 : global::System.Data.DataSet {
        
        private crms_reference_erpDataTable tablecrms_reference_erp;
        
        public dsReferenceERP1() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crms_reference_erpDataTable crms_reference_erp {
            get {
                return this.tablecrms_reference_erp;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsReferenceERP1 cln = ((dsReferenceERP1)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrms_reference_erp = ((crms_reference_erpDataTable)(base.Tables["crms_reference_erp"]));
            if ((this.tablecrms_reference_erp != null)) {
                this.tablecrms_reference_erp.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsReferenceERP1";
            this.EnforceConstraints = true;
            this.tablecrms_reference_erp = new crms_reference_erpDataTable();
            base.Tables.Add(this.tablecrms_reference_erp);
        }
        
        public delegate void crms_reference_erpRowChangeEventHandler(object sender, crms_reference_erpRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crms_reference_erpDataTable : global::System.Data.TypedTableBase<crms_reference_erpRow> {

            private global::System.Data.DataColumn columnid_table;

            public global::System.Data.DataColumn id_tableColumn {
                get {
                    return this.columnid_table;
                }
            }

            private global::System.Data.DataColumn columnid_colonne;

            public global::System.Data.DataColumn id_colonneColumn {
                get {
                    return this.columnid_colonne;
                }
            }
            
            private global::System.Data.DataColumn columnlib_colonne;
            
            private global::System.Data.DataColumn columnlib_table;
            
            public crms_reference_erpDataTable() {
                this.TableName = "crms_reference_erp";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn lib_colonneColumn {
                get {
                    return this.columnlib_colonne;
                }
            }
            
            public global::System.Data.DataColumn lib_tableColumn {
                get {
                    return this.columnlib_table;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crms_reference_erpRow this[int index] {
                get {
                    return ((crms_reference_erpRow)(this.Rows[index]));
                }
            }
            
            public void Addcrms_reference_erpRow(crms_reference_erpRow row) {
                this.Rows.Add(row);
            }
            
            public crms_reference_erpRow Newcrms_reference_erpRow() {
                return ((crms_reference_erpRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crms_reference_erpDataTable cln = ((crms_reference_erpDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crms_reference_erpDataTable();
            }
            
            internal void InitVars() {
                this.columnlib_colonne = base.Columns["lib_colonne"];
                this.columnlib_table = base.Columns["lib_table"];
                this.columnid_table = base.Columns["id_table"];
                this.columnid_colonne = base.Columns["id_colonne"];
            }
            
            private void InitClass() {
                this.columnlib_colonne = new global::System.Data.DataColumn("lib_colonne", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_colonne);
                this.columnlib_table = new global::System.Data.DataColumn("lib_table", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_table);
                this.columnid_table = new global::System.Data.DataColumn("id_table", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_table);
                this.columnid_colonne = new global::System.Data.DataColumn("id_colonne", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_colonne);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crms_reference_erpRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crms_reference_erpRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crms_reference_erpRow : global::System.Data.DataRow {

            public short id_table {
                get {
                    try {
                        return ((short)(this[this.tablecrms_reference_erp.id_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_table\' in table \'crms_reference_erp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_reference_erp.id_tableColumn] = value;
                }
            }

            public int id_colonne {
                get {
                    try {
                        return ((int)(this[this.tablecrms_reference_erp.id_colonneColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_colonne\' in table \'crms_reference_erp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_reference_erp.id_colonneColumn] = value;
                }
            }
            
            private crms_reference_erpDataTable tablecrms_reference_erp;
            
            internal crms_reference_erpRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrms_reference_erp = ((crms_reference_erpDataTable)(this.Table));
            }
            
            public string lib_colonne {
                get {
                    try {
                        return ((string)(this[this.tablecrms_reference_erp.lib_colonneColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_colonne\' in table \'crms_reference_erp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_reference_erp.lib_colonneColumn] = value;
                }
            }
            
            public string lib_table {
                get {
                    try {
                        return ((string)(this[this.tablecrms_reference_erp.lib_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_table\' in table \'crms_reference_erp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_reference_erp.lib_tableColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crms_reference_erpRowChangeEvent : global::System.EventArgs {
            
            private crms_reference_erpRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crms_reference_erpRowChangeEvent(crms_reference_erpRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crms_reference_erpRow Row {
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
