#pragma warning disable 1591
// Generated from the parts' uses of dsSectActivite0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsSectActivite0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsSectActivite0 : global::System.Data.DataSet {
        
        private crmp_sect_activiteDataTable tablecrmp_sect_activite;
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_sect_activiteDataTable crmp_sect_activite {
            get {
                return this.tablecrmp_sect_activite;
            }
        }
        
        public dsSectActivite0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        public override global::System.Data.DataSet Clone() {
            dsSectActivite0 cln = ((dsSectActivite0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmp_sect_activite = ((crmp_sect_activiteDataTable)(base.Tables["crmp_sect_activite"]));
            if ((this.tablecrmp_sect_activite != null)) {
                this.tablecrmp_sect_activite.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsSectActivite0";
            this.EnforceConstraints = true;
            this.tablecrmp_sect_activite = new crmp_sect_activiteDataTable();
            base.Tables.Add(this.tablecrmp_sect_activite);
        }
        
        
        public partial class crmp_sect_activiteDataTable : global::System.Data.TypedTableBase<crmp_sect_activiteRow> {
            private global::System.Data.DataColumn columnlib_sect_activite;
            
            public global::System.Data.DataColumn lib_sect_activiteColumn {
                get {
                    return this.columnlib_sect_activite;
                }
            }
            
            private global::System.Data.DataColumn columnid_sect_activite;
            
            public global::System.Data.DataColumn id_sect_activiteColumn {
                get {
                    return this.columnid_sect_activite;
                }
            }
            
            
            public crmp_sect_activiteDataTable() {
                this.TableName = "crmp_sect_activite";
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
            
            public crmp_sect_activiteRow this[int index] {
                get {
                    return ((crmp_sect_activiteRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_sect_activiteRow(crmp_sect_activiteRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_sect_activiteRow Newcrmp_sect_activiteRow() {
                return ((crmp_sect_activiteRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_sect_activiteDataTable cln = ((crmp_sect_activiteDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_sect_activiteDataTable();
            }
            
            internal void InitVars() {
                this.columnlib_sect_activite = base.Columns["lib_sect_activite"];
                this.columnid_sect_activite = base.Columns["id_sect_activite"];
            }
            
            private void InitClass() {
                this.columnlib_sect_activite = new global::System.Data.DataColumn("lib_sect_activite", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_sect_activite);
                this.columnid_sect_activite = new global::System.Data.DataColumn("id_sect_activite", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_sect_activite);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmp_sect_activiteRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_sect_activiteRow);
            }
        }
        
        public partial class crmp_sect_activiteRow : global::System.Data.DataRow {
            public string lib_sect_activite {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_sect_activite.lib_sect_activiteColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_sect_activite\' in table \'crmp_sect_activite\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_sect_activite.lib_sect_activiteColumn] = value;
                }
            }
            
            public int id_sect_activite {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_sect_activite.id_sect_activiteColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_sect_activite\' in table \'crmp_sect_activite\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_sect_activite.id_sect_activiteColumn] = value;
                }
            }
            
            
            private crmp_sect_activiteDataTable tablecrmp_sect_activite;
            
            internal crmp_sect_activiteRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_sect_activite = ((crmp_sect_activiteDataTable)(this.Table));
            }
        }
    }
}
#pragma warning restore 1591
