#pragma warning disable 1591
// Generated from the parts' uses of dsNafDivision0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsNafDivision0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsNafDivision0 : global::System.Data.DataSet {
        
        private crmp_naf_divisionDataTable tablecrmp_naf_division;
        
        public dsNafDivision0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_naf_divisionDataTable crmp_naf_division {
            get {
                return this.tablecrmp_naf_division;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsNafDivision0 cln = ((dsNafDivision0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmp_naf_division = ((crmp_naf_divisionDataTable)(base.Tables["crmp_naf_division"]));
            if ((this.tablecrmp_naf_division != null)) {
                this.tablecrmp_naf_division.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsNafDivision0";
            this.EnforceConstraints = true;
            this.tablecrmp_naf_division = new crmp_naf_divisionDataTable();
            base.Tables.Add(this.tablecrmp_naf_division);
        }
        
        public delegate void crmp_naf_divisionRowChangeEventHandler(object sender, crmp_naf_divisionRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmp_naf_divisionDataTable : global::System.Data.TypedTableBase<crmp_naf_divisionRow> {

            private global::System.Data.DataColumn columncod_naf_division;

            public global::System.Data.DataColumn cod_naf_divisionColumn {
                get {
                    return this.columncod_naf_division;
                }
            }

            private global::System.Data.DataColumn columnlib_naf_division;

            public global::System.Data.DataColumn lib_naf_divisionColumn {
                get {
                    return this.columnlib_naf_division;
                }
            }
            
            public crmp_naf_divisionDataTable() {
                this.TableName = "crmp_naf_division";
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
            
            public crmp_naf_divisionRow this[int index] {
                get {
                    return ((crmp_naf_divisionRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_naf_divisionRow(crmp_naf_divisionRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_naf_divisionRow Newcrmp_naf_divisionRow() {
                return ((crmp_naf_divisionRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_naf_divisionDataTable cln = ((crmp_naf_divisionDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_naf_divisionDataTable();
            }
            
            internal void InitVars() {
                this.columncod_naf_division = base.Columns["cod_naf_division"];
                this.columnlib_naf_division = base.Columns["lib_naf_division"];
            }
            
            private void InitClass() {
                this.columncod_naf_division = new global::System.Data.DataColumn("cod_naf_division", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncod_naf_division);
                this.columnlib_naf_division = new global::System.Data.DataColumn("lib_naf_division", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_naf_division);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmp_naf_divisionRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_naf_divisionRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmp_naf_divisionRow : global::System.Data.DataRow {

            public string cod_naf_division {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_naf_division.cod_naf_divisionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_naf_division\' in table \'crmp_naf_division\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_naf_division.cod_naf_divisionColumn] = value;
                }
            }

            public string lib_naf_division {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_naf_division.lib_naf_divisionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_naf_division\' in table \'crmp_naf_division\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_naf_division.lib_naf_divisionColumn] = value;
                }
            }
            
            private crmp_naf_divisionDataTable tablecrmp_naf_division;
            
            internal crmp_naf_divisionRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_naf_division = ((crmp_naf_divisionDataTable)(this.Table));
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmp_naf_divisionRowChangeEvent : global::System.EventArgs {
            
            private crmp_naf_divisionRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmp_naf_divisionRowChangeEvent(crmp_naf_divisionRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmp_naf_divisionRow Row {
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
