#pragma warning disable 1591
// Generated from the parts' uses of dsMetaListElt0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsMetaListElt0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsMetaListElt0 : global::System.Data.DataSet {
        
        private crmp_meta_list_eltDataTable tablecrmp_meta_list_elt;
        
        public dsMetaListElt0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_meta_list_eltDataTable crmp_meta_list_elt {
            get {
                return this.tablecrmp_meta_list_elt;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsMetaListElt0 cln = ((dsMetaListElt0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmp_meta_list_elt = ((crmp_meta_list_eltDataTable)(base.Tables["crmp_meta_list_elt"]));
            if ((this.tablecrmp_meta_list_elt != null)) {
                this.tablecrmp_meta_list_elt.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsMetaListElt0";
            this.EnforceConstraints = true;
            this.tablecrmp_meta_list_elt = new crmp_meta_list_eltDataTable();
            base.Tables.Add(this.tablecrmp_meta_list_elt);
        }
        
        public delegate void crmp_meta_list_eltRowChangeEventHandler(object sender, crmp_meta_list_eltRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmp_meta_list_eltDataTable : global::System.Data.TypedTableBase<crmp_meta_list_eltRow> {
            
            public crmp_meta_list_eltDataTable() {
                this.TableName = "crmp_meta_list_elt";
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
            
            public crmp_meta_list_eltRow this[int index] {
                get {
                    return ((crmp_meta_list_eltRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_meta_list_eltRow(crmp_meta_list_eltRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_meta_list_eltRow Newcrmp_meta_list_eltRow() {
                return ((crmp_meta_list_eltRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_meta_list_eltDataTable cln = ((crmp_meta_list_eltDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_meta_list_eltDataTable();
            }
            
            internal void InitVars() {
            }
            
            private void InitClass() {
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmp_meta_list_eltRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_meta_list_eltRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmp_meta_list_eltRow : global::System.Data.DataRow {
            
            private crmp_meta_list_eltDataTable tablecrmp_meta_list_elt;
            
            internal crmp_meta_list_eltRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_meta_list_elt = ((crmp_meta_list_eltDataTable)(this.Table));
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmp_meta_list_eltRowChangeEvent : global::System.EventArgs {
            
            private crmp_meta_list_eltRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmp_meta_list_eltRowChangeEvent(crmp_meta_list_eltRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmp_meta_list_eltRow Row {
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
