#pragma warning disable 1591
// Generated from the parts' uses of dsMetaOnglet0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsMetaOnglet0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsMetaOnglet0 : global::System.Data.DataSet {
        
        private crmp_meta_ongletDataTable tablecrmp_meta_onglet;
        
        public dsMetaOnglet0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_meta_ongletDataTable crmp_meta_onglet {
            get {
                return this.tablecrmp_meta_onglet;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsMetaOnglet0 cln = ((dsMetaOnglet0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmp_meta_onglet = ((crmp_meta_ongletDataTable)(base.Tables["crmp_meta_onglet"]));
            if ((this.tablecrmp_meta_onglet != null)) {
                this.tablecrmp_meta_onglet.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsMetaOnglet0";
            this.EnforceConstraints = true;
            this.tablecrmp_meta_onglet = new crmp_meta_ongletDataTable();
            base.Tables.Add(this.tablecrmp_meta_onglet);
        }
        
        public delegate void crmp_meta_ongletRowChangeEventHandler(object sender, crmp_meta_ongletRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmp_meta_ongletDataTable : global::System.Data.TypedTableBase<crmp_meta_ongletRow> {
            
            private global::System.Data.DataColumn columnid_meta_onglet;
            
            private global::System.Data.DataColumn columnlib_meta_onglet;
            
            public crmp_meta_ongletDataTable() {
                this.TableName = "crmp_meta_onglet";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_meta_ongletColumn {
                get {
                    return this.columnid_meta_onglet;
                }
            }
            
            public global::System.Data.DataColumn lib_meta_ongletColumn {
                get {
                    return this.columnlib_meta_onglet;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmp_meta_ongletRow this[int index] {
                get {
                    return ((crmp_meta_ongletRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_meta_ongletRow(crmp_meta_ongletRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_meta_ongletRow Newcrmp_meta_ongletRow() {
                return ((crmp_meta_ongletRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_meta_ongletDataTable cln = ((crmp_meta_ongletDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_meta_ongletDataTable();
            }
            
            internal void InitVars() {
                this.columnid_meta_onglet = base.Columns["id_meta_onglet"];
                this.columnlib_meta_onglet = base.Columns["lib_meta_onglet"];
            }
            
            private void InitClass() {
                this.columnid_meta_onglet = new global::System.Data.DataColumn("id_meta_onglet", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_meta_onglet);
                this.columnlib_meta_onglet = new global::System.Data.DataColumn("lib_meta_onglet", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_meta_onglet);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmp_meta_ongletRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_meta_ongletRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmp_meta_ongletRow : global::System.Data.DataRow {
            
            private crmp_meta_ongletDataTable tablecrmp_meta_onglet;
            
            internal crmp_meta_ongletRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_meta_onglet = ((crmp_meta_ongletDataTable)(this.Table));
            }
            
            public int id_meta_onglet {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_meta_onglet.id_meta_ongletColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_meta_onglet\' in table \'crmp_meta_onglet\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_meta_onglet.id_meta_ongletColumn] = value;
                }
            }
            
            public string lib_meta_onglet {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_meta_onglet.lib_meta_ongletColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_meta_onglet\' in table \'crmp_meta_onglet\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_meta_onglet.lib_meta_ongletColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmp_meta_ongletRowChangeEvent : global::System.EventArgs {
            
            private crmp_meta_ongletRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmp_meta_ongletRowChangeEvent(crmp_meta_ongletRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmp_meta_ongletRow Row {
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
