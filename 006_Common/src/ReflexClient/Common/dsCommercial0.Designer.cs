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
            }
            
            private void InitClass() {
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
