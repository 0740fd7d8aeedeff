#pragma warning disable 1591
// Generated from the parts' uses of dsPays0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsPays0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsPays0 : global::System.Data.DataSet {
        
        private crmp_paysDataTable tablecrmp_pays;
        
        public dsPays0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_paysDataTable crmp_pays {
            get {
                return this.tablecrmp_pays;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsPays0 cln = ((dsPays0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmp_pays = ((crmp_paysDataTable)(base.Tables["crmp_pays"]));
            if ((this.tablecrmp_pays != null)) {
                this.tablecrmp_pays.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsPays0";
            this.EnforceConstraints = true;
            this.tablecrmp_pays = new crmp_paysDataTable();
            base.Tables.Add(this.tablecrmp_pays);
        }
        
        public delegate void crmp_paysRowChangeEventHandler(object sender, crmp_paysRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmp_paysDataTable : global::System.Data.TypedTableBase<crmp_paysRow> {
            
            private global::System.Data.DataColumn columncod_pays;
            
            private global::System.Data.DataColumn columnlib_pays;
            
            public crmp_paysDataTable() {
                this.TableName = "crmp_pays";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn cod_paysColumn {
                get {
                    return this.columncod_pays;
                }
            }
            
            public global::System.Data.DataColumn lib_paysColumn {
                get {
                    return this.columnlib_pays;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmp_paysRow this[int index] {
                get {
                    return ((crmp_paysRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_paysRow(crmp_paysRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_paysRow Newcrmp_paysRow() {
                return ((crmp_paysRow)(this.NewRow()));
            }
            
            public crmp_paysRow FindBycod_pays(string cod_pays) {
                return ((crmp_paysRow)(this.Rows.Find(new object[] {
                            cod_pays})));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_paysDataTable cln = ((crmp_paysDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_paysDataTable();
            }
            
            internal void InitVars() {
                this.columncod_pays = base.Columns["cod_pays"];
                this.columnlib_pays = base.Columns["lib_pays"];
            }
            
            private void InitClass() {
                this.columncod_pays = new global::System.Data.DataColumn("cod_pays", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncod_pays);
                this.columnlib_pays = new global::System.Data.DataColumn("lib_pays", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_pays);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columncod_pays}, true));
                this.columncod_pays.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmp_paysRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_paysRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmp_paysRow : global::System.Data.DataRow {
            
            private crmp_paysDataTable tablecrmp_pays;
            
            internal crmp_paysRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_pays = ((crmp_paysDataTable)(this.Table));
            }
            
            public string cod_pays {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_pays.cod_paysColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_pays\' in table \'crmp_pays\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_pays.cod_paysColumn] = value;
                }
            }
            
            public string lib_pays {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_pays.lib_paysColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_pays\' in table \'crmp_pays\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_pays.lib_paysColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmp_paysRowChangeEvent : global::System.EventArgs {
            
            private crmp_paysRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmp_paysRowChangeEvent(crmp_paysRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmp_paysRow Row {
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
