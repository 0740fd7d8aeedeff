#pragma warning disable 1591
// Generated from the parts' uses of dsMetaList0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsMetaList0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsMetaList0 : global::System.Data.DataSet {
        
        private crmp_meta_listDataTable tablecrmp_meta_list;
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_meta_listDataTable crmp_meta_list {
            get {
                return this.tablecrmp_meta_list;
            }
        }
        
        public dsMetaList0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        public override global::System.Data.DataSet Clone() {
            dsMetaList0 cln = ((dsMetaList0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmp_meta_list = ((crmp_meta_listDataTable)(base.Tables["crmp_meta_list"]));
            if ((this.tablecrmp_meta_list != null)) {
                this.tablecrmp_meta_list.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsMetaList0";
            this.EnforceConstraints = true;
            this.tablecrmp_meta_list = new crmp_meta_listDataTable();
            base.Tables.Add(this.tablecrmp_meta_list);
        }
        
        
        public partial class crmp_meta_listDataTable : global::System.Data.TypedTableBase<crmp_meta_listRow> {
            private global::System.Data.DataColumn columnlib_meta_list;
            
            public global::System.Data.DataColumn lib_meta_listColumn {
                get {
                    return this.columnlib_meta_list;
                }
            }
            
            private global::System.Data.DataColumn columnid_meta_list;
            
            public global::System.Data.DataColumn id_meta_listColumn {
                get {
                    return this.columnid_meta_list;
                }
            }
            
            
            public crmp_meta_listDataTable() {
                this.TableName = "crmp_meta_list";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmp_meta_listRow this[int index] {
                get {
                    return ((crmp_meta_listRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_meta_listRow(crmp_meta_listRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_meta_listRow Newcrmp_meta_listRow() {
                return ((crmp_meta_listRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_meta_listDataTable cln = ((crmp_meta_listDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_meta_listDataTable();
            }
            
            internal void InitVars() {
                this.columnlib_meta_list = base.Columns["lib_meta_list"];
                this.columnid_meta_list = base.Columns["id_meta_list"];
            }
            
            private void InitClass() {
                this.columnlib_meta_list = new global::System.Data.DataColumn("lib_meta_list", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_meta_list);
                this.columnid_meta_list = new global::System.Data.DataColumn("id_meta_list", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_meta_list);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmp_meta_listRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_meta_listRow);
            }
        }
        
        public partial class crmp_meta_listRow : global::System.Data.DataRow {
            public string lib_meta_list {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_meta_list.lib_meta_listColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_meta_list\' in table \'crmp_meta_list\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_meta_list.lib_meta_listColumn] = value;
                }
            }
            
            public int id_meta_list {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_meta_list.id_meta_listColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_meta_list\' in table \'crmp_meta_list\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_meta_list.id_meta_listColumn] = value;
                }
            }
            
            
            private crmp_meta_listDataTable tablecrmp_meta_list;
            
            internal crmp_meta_listRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_meta_list = ((crmp_meta_listDataTable)(this.Table));
            }
        }
    }
}
#pragma warning restore 1591
