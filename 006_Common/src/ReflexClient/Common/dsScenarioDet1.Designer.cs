#pragma warning disable 1591
// Generated from the parts' uses of dsScenarioDet1.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsScenarioDet1")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsScenarioDet1 : global::System.Data.DataSet {
        
        private crmp_scenario_detDataTable tablecrmp_scenario_det;
        
        public dsScenarioDet1() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_scenario_detDataTable crmp_scenario_det {
            get {
                return this.tablecrmp_scenario_det;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsScenarioDet1 cln = ((dsScenarioDet1)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmp_scenario_det = ((crmp_scenario_detDataTable)(base.Tables["crmp_scenario_det"]));
            if ((this.tablecrmp_scenario_det != null)) {
                this.tablecrmp_scenario_det.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsScenarioDet1";
            this.EnforceConstraints = true;
            this.tablecrmp_scenario_det = new crmp_scenario_detDataTable();
            base.Tables.Add(this.tablecrmp_scenario_det);
        }
        
        public delegate void crmp_scenario_detRowChangeEventHandler(object sender, crmp_scenario_detRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmp_scenario_detDataTable : global::System.Data.TypedTableBase<crmp_scenario_detRow> {
            
            public crmp_scenario_detDataTable() {
                this.TableName = "crmp_scenario_det";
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
            
            public crmp_scenario_detRow this[int index] {
                get {
                    return ((crmp_scenario_detRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_scenario_detRow(crmp_scenario_detRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_scenario_detRow Newcrmp_scenario_detRow() {
                return ((crmp_scenario_detRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_scenario_detDataTable cln = ((crmp_scenario_detDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_scenario_detDataTable();
            }
            
            internal void InitVars() {
            }
            
            private void InitClass() {
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmp_scenario_detRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_scenario_detRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmp_scenario_detRow : global::System.Data.DataRow {
            
            private crmp_scenario_detDataTable tablecrmp_scenario_det;
            
            internal crmp_scenario_detRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_scenario_det = ((crmp_scenario_detDataTable)(this.Table));
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmp_scenario_detRowChangeEvent : global::System.EventArgs {
            
            private crmp_scenario_detRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmp_scenario_detRowChangeEvent(crmp_scenario_detRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmp_scenario_detRow Row {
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
