#pragma warning disable 1591
// Generated from the parts' uses of dsCommercial0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsCommercial0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsCommercial0 : global::System.Data.DataSet {
        
        private crmp_commercialDataTable tablecrmp_commercial;
        
        public dsCommercial0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_commercialDataTable crmp_commercial {
            get {
                return this.tablecrmp_commercial;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsCommercial0 cln = ((dsCommercial0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmp_commercial = ((crmp_commercialDataTable)(base.Tables["crmp_commercial"]));
            if ((this.tablecrmp_commercial != null)) {
                this.tablecrmp_commercial.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsCommercial0";
            this.EnforceConstraints = true;
            this.tablecrmp_commercial = new crmp_commercialDataTable();
            base.Tables.Add(this.tablecrmp_commercial);
        }
        
        public delegate void crmp_commercialRowChangeEventHandler(object sender, crmp_commercialRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmp_commercialDataTable : global::System.Data.TypedTableBase<crmp_commercialRow> {
            private global::System.Data.DataColumn columnlib_commercial;
            
            public global::System.Data.DataColumn lib_commercialColumn {
                get {
                    return this.columnlib_commercial;
                }
            }
            
            private global::System.Data.DataColumn columnid_commercial;
            
            public global::System.Data.DataColumn id_commercialColumn {
                get {
                    return this.columnid_commercial;
                }
            }
            
            
            public crmp_commercialDataTable() {
                this.TableName = "crmp_commercial";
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
            
            public crmp_commercialRow this[int index] {
                get {
                    return ((crmp_commercialRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_commercialRow(crmp_commercialRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_commercialRow Newcrmp_commercialRow() {
                return ((crmp_commercialRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_commercialDataTable cln = ((crmp_commercialDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_commercialDataTable();
            }
            
            internal void InitVars() {
                this.columnlib_commercial = base.Columns["lib_commercial"];
                this.columnid_commercial = base.Columns["id_commercial"];
            }
            
            private void InitClass() {
                this.columnlib_commercial = new global::System.Data.DataColumn("lib_commercial", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_commercial);
                this.columnid_commercial = new global::System.Data.DataColumn("id_commercial", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_commercial);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmp_commercialRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_commercialRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmp_commercialRow : global::System.Data.DataRow {
            public string lib_commercial {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_commercial.lib_commercialColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_commercial\' in table \'crmp_commercial\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_commercial.lib_commercialColumn] = value;
                }
            }
            
            public int id_commercial {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_commercial.id_commercialColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_commercial\' in table \'crmp_commercial\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_commercial.id_commercialColumn] = value;
                }
            }
            
            
            private crmp_commercialDataTable tablecrmp_commercial;
            
            internal crmp_commercialRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_commercial = ((crmp_commercialDataTable)(this.Table));
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmp_commercialRowChangeEvent : global::System.EventArgs {
            
            private crmp_commercialRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmp_commercialRowChangeEvent(crmp_commercialRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmp_commercialRow Row {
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
