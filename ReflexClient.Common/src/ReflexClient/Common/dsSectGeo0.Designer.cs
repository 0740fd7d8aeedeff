#pragma warning disable 1591
// Generated from the parts' uses of dsSectGeo0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsSectGeo0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsSectGeo0 : global::System.Data.DataSet {
        
        private crmp_sect_geoDataTable tablecrmp_sect_geo;
        
        public dsSectGeo0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_sect_geoDataTable crmp_sect_geo {
            get {
                return this.tablecrmp_sect_geo;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsSectGeo0 cln = ((dsSectGeo0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmp_sect_geo = ((crmp_sect_geoDataTable)(base.Tables["crmp_sect_geo"]));
            if ((this.tablecrmp_sect_geo != null)) {
                this.tablecrmp_sect_geo.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsSectGeo0";
            this.EnforceConstraints = true;
            this.tablecrmp_sect_geo = new crmp_sect_geoDataTable();
            base.Tables.Add(this.tablecrmp_sect_geo);
        }
        
        public delegate void crmp_sect_geoRowChangeEventHandler(object sender, crmp_sect_geoRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmp_sect_geoDataTable : global::System.Data.TypedTableBase<crmp_sect_geoRow> {
            
            private global::System.Data.DataColumn columnid_sect_geo;
            
            private global::System.Data.DataColumn columnlib_sect_geo;
            
            public crmp_sect_geoDataTable() {
                this.TableName = "crmp_sect_geo";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_sect_geoColumn {
                get {
                    return this.columnid_sect_geo;
                }
            }
            
            public global::System.Data.DataColumn lib_sect_geoColumn {
                get {
                    return this.columnlib_sect_geo;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmp_sect_geoRow this[int index] {
                get {
                    return ((crmp_sect_geoRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_sect_geoRow(crmp_sect_geoRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_sect_geoRow Newcrmp_sect_geoRow() {
                return ((crmp_sect_geoRow)(this.NewRow()));
            }
            
            public crmp_sect_geoRow FindByid_sect_geo(int id_sect_geo) {
                return ((crmp_sect_geoRow)(this.Rows.Find(new object[] {
                            id_sect_geo})));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_sect_geoDataTable cln = ((crmp_sect_geoDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_sect_geoDataTable();
            }
            
            internal void InitVars() {
                this.columnid_sect_geo = base.Columns["id_sect_geo"];
                this.columnlib_sect_geo = base.Columns["lib_sect_geo"];
            }
            
            private void InitClass() {
                this.columnid_sect_geo = new global::System.Data.DataColumn("id_sect_geo", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_sect_geo);
                this.columnlib_sect_geo = new global::System.Data.DataColumn("lib_sect_geo", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_sect_geo);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnid_sect_geo}, true));
                this.columnid_sect_geo.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmp_sect_geoRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_sect_geoRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmp_sect_geoRow : global::System.Data.DataRow {
            
            private crmp_sect_geoDataTable tablecrmp_sect_geo;
            
            internal crmp_sect_geoRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_sect_geo = ((crmp_sect_geoDataTable)(this.Table));
            }
            
            public int id_sect_geo {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_sect_geo.id_sect_geoColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_sect_geo\' in table \'crmp_sect_geo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_sect_geo.id_sect_geoColumn] = value;
                }
            }
            
            public string lib_sect_geo {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_sect_geo.lib_sect_geoColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_sect_geo\' in table \'crmp_sect_geo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_sect_geo.lib_sect_geoColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmp_sect_geoRowChangeEvent : global::System.EventArgs {
            
            private crmp_sect_geoRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmp_sect_geoRowChangeEvent(crmp_sect_geoRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmp_sect_geoRow Row {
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
