#pragma warning disable 1591
// Generated from the parts' uses of dsProjet1.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsProjet1")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsProjet1 : global::System.Data.DataSet {
        
        private crmd_projetDataTable tablecrmd_projet;
        
        public dsProjet1() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_projetDataTable crmd_projet {
            get {
                return this.tablecrmd_projet;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsProjet1 cln = ((dsProjet1)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmd_projet = ((crmd_projetDataTable)(base.Tables["crmd_projet"]));
            if ((this.tablecrmd_projet != null)) {
                this.tablecrmd_projet.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsProjet1";
            this.EnforceConstraints = true;
            this.tablecrmd_projet = new crmd_projetDataTable();
            base.Tables.Add(this.tablecrmd_projet);
        }
        
        public delegate void crmd_projetRowChangeEventHandler(object sender, crmd_projetRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_projetDataTable : global::System.Data.TypedTableBase<crmd_projetRow> {
            
            private global::System.Data.DataColumn columnid_projet;
            
            private global::System.Data.DataColumn columnlib_projet;
            
            public crmd_projetDataTable() {
                this.TableName = "crmd_projet";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_projetColumn {
                get {
                    return this.columnid_projet;
                }
            }
            
            public global::System.Data.DataColumn lib_projetColumn {
                get {
                    return this.columnlib_projet;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmd_projetRow this[int index] {
                get {
                    return ((crmd_projetRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_projetRow(crmd_projetRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_projetRow Newcrmd_projetRow() {
                return ((crmd_projetRow)(this.NewRow()));
            }
            
            public crmd_projetRow FindByid_projet(int id_projet) {
                return ((crmd_projetRow)(this.Rows.Find(new object[] {
                            id_projet})));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_projetDataTable cln = ((crmd_projetDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_projetDataTable();
            }
            
            internal void InitVars() {
                this.columnid_projet = base.Columns["id_projet"];
                this.columnlib_projet = base.Columns["lib_projet"];
            }
            
            private void InitClass() {
                this.columnid_projet = new global::System.Data.DataColumn("id_projet", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_projet);
                this.columnlib_projet = new global::System.Data.DataColumn("lib_projet", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_projet);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnid_projet}, true));
                this.columnid_projet.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_projetRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmd_projetRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_projetRow : global::System.Data.DataRow {
            
            private crmd_projetDataTable tablecrmd_projet;
            
            internal crmd_projetRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_projet = ((crmd_projetDataTable)(this.Table));
            }
            
            public int id_projet {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_projet.id_projetColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_projet\' in table \'crmd_projet\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_projet.id_projetColumn] = value;
                }
            }
            
            public string lib_projet {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_projet.lib_projetColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_projet\' in table \'crmd_projet\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_projet.lib_projetColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_projetRowChangeEvent : global::System.EventArgs {
            
            private crmd_projetRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_projetRowChangeEvent(crmd_projetRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_projetRow Row {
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
