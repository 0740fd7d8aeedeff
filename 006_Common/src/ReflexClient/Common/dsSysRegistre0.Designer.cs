#pragma warning disable 1591
// Generated from the parts' uses of dsSysRegistre0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsSysRegistre0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsSysRegistre0 : global::System.Data.DataSet {
        
        private sys_registreDataTable tablesys_registre;
        
        public dsSysRegistre0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public sys_registreDataTable sys_registre {
            get {
                return this.tablesys_registre;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsSysRegistre0 cln = ((dsSysRegistre0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablesys_registre = ((sys_registreDataTable)(base.Tables["sys_registre"]));
            if ((this.tablesys_registre != null)) {
                this.tablesys_registre.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsSysRegistre0";
            this.EnforceConstraints = true;
            this.tablesys_registre = new sys_registreDataTable();
            base.Tables.Add(this.tablesys_registre);
        }
        
        public delegate void sys_registreRowChangeEventHandler(object sender, sys_registreRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class sys_registreDataTable : global::System.Data.TypedTableBase<sys_registreRow> {
            
            public sys_registreDataTable() {
                this.TableName = "sys_registre";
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
            
            public sys_registreRow this[int index] {
                get {
                    return ((sys_registreRow)(this.Rows[index]));
                }
            }
            
            public void Addsys_registreRow(sys_registreRow row) {
                this.Rows.Add(row);
            }
            
            public sys_registreRow Newsys_registreRow() {
                return ((sys_registreRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                sys_registreDataTable cln = ((sys_registreDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new sys_registreDataTable();
            }
            
            internal void InitVars() {
            }
            
            private void InitClass() {
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new sys_registreRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(sys_registreRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class sys_registreRow : global::System.Data.DataRow {
            
            private sys_registreDataTable tablesys_registre;
            
            internal sys_registreRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablesys_registre = ((sys_registreDataTable)(this.Table));
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class sys_registreRowChangeEvent : global::System.EventArgs {
            
            private sys_registreRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public sys_registreRowChangeEvent(sys_registreRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public sys_registreRow Row {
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
