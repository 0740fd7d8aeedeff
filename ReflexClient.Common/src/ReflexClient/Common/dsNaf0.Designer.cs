#pragma warning disable 1591
// Generated from the parts' uses of dsNaf0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsNaf0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsNaf0 : global::System.Data.DataSet {
        
        private crmp_nafDataTable tablecrmp_naf;
        
        public dsNaf0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_nafDataTable crmp_naf {
            get {
                return this.tablecrmp_naf;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsNaf0 cln = ((dsNaf0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmp_naf = ((crmp_nafDataTable)(base.Tables["crmp_naf"]));
            if ((this.tablecrmp_naf != null)) {
                this.tablecrmp_naf.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsNaf0";
            this.EnforceConstraints = true;
            this.tablecrmp_naf = new crmp_nafDataTable();
            base.Tables.Add(this.tablecrmp_naf);
        }
        
        public delegate void crmp_nafRowChangeEventHandler(object sender, crmp_nafRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmp_nafDataTable : global::System.Data.TypedTableBase<crmp_nafRow> {
            
            private global::System.Data.DataColumn columncod_naf;
            
            private global::System.Data.DataColumn columncod_naf_division;
            
            private global::System.Data.DataColumn columnid_naf;
            
            private global::System.Data.DataColumn columnlib_naf;
            
            public crmp_nafDataTable() {
                this.TableName = "crmp_naf";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn cod_nafColumn {
                get {
                    return this.columncod_naf;
                }
            }
            
            public global::System.Data.DataColumn cod_naf_divisionColumn {
                get {
                    return this.columncod_naf_division;
                }
            }
            
            public global::System.Data.DataColumn id_nafColumn {
                get {
                    return this.columnid_naf;
                }
            }
            
            public global::System.Data.DataColumn lib_nafColumn {
                get {
                    return this.columnlib_naf;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmp_nafRow this[int index] {
                get {
                    return ((crmp_nafRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_nafRow(crmp_nafRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_nafRow Newcrmp_nafRow() {
                return ((crmp_nafRow)(this.NewRow()));
            }
            
            /// <summary>The row of this NAF code (its spaces ignored), or null.</summary>
            public crmp_nafRow FindByCodNAF(string cod_naf) {
                foreach (crmp_nafRow row in this.Rows) {
                    if (!row.IsNull(this.columncod_naf) && string.Equals(row.cod_naf.Trim(), (cod_naf ?? "").Trim(), global::System.StringComparison.OrdinalIgnoreCase)) {
                        return row;
                    }
                }
                return null;
            }
            
            public crmp_nafRow FindByid_naf(short id_naf) {
                return ((crmp_nafRow)(this.Rows.Find(new object[] {
                            id_naf})));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_nafDataTable cln = ((crmp_nafDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_nafDataTable();
            }
            
            internal void InitVars() {
                this.columncod_naf = base.Columns["cod_naf"];
                this.columncod_naf_division = base.Columns["cod_naf_division"];
                this.columnid_naf = base.Columns["id_naf"];
                this.columnlib_naf = base.Columns["lib_naf"];
            }
            
            private void InitClass() {
                this.columncod_naf = new global::System.Data.DataColumn("cod_naf", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncod_naf);
                this.columncod_naf_division = new global::System.Data.DataColumn("cod_naf_division", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncod_naf_division);
                this.columnid_naf = new global::System.Data.DataColumn("id_naf", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_naf);
                this.columnlib_naf = new global::System.Data.DataColumn("lib_naf", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_naf);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnid_naf}, true));
                this.columnid_naf.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmp_nafRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_nafRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmp_nafRow : global::System.Data.DataRow {
            
            private crmp_nafDataTable tablecrmp_naf;
            
            internal crmp_nafRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_naf = ((crmp_nafDataTable)(this.Table));
            }
            
            public string cod_naf {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_naf.cod_nafColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_naf\' in table \'crmp_naf\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_naf.cod_nafColumn] = value;
                }
            }
            
            public string cod_naf_division {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_naf.cod_naf_divisionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_naf_division\' in table \'crmp_naf\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_naf.cod_naf_divisionColumn] = value;
                }
            }
            
            public short id_naf {
                get {
                    try {
                        return ((short)(this[this.tablecrmp_naf.id_nafColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_naf\' in table \'crmp_naf\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_naf.id_nafColumn] = value;
                }
            }
            
            public string lib_naf {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_naf.lib_nafColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_naf\' in table \'crmp_naf\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_naf.lib_nafColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmp_nafRowChangeEvent : global::System.EventArgs {
            
            private crmp_nafRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmp_nafRowChangeEvent(crmp_nafRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmp_nafRow Row {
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
