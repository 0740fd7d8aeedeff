#pragma warning disable 1591
// Generated from the parts' uses of dsEtapeVente0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsEtapeVente0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsEtapeVente0 : global::System.Data.DataSet {
        
        private crmp_etape_venteDataTable tablecrmp_etape_vente;
        
        public dsEtapeVente0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_etape_venteDataTable crmp_etape_vente {
            get {
                return this.tablecrmp_etape_vente;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsEtapeVente0 cln = ((dsEtapeVente0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmp_etape_vente = ((crmp_etape_venteDataTable)(base.Tables["crmp_etape_vente"]));
            if ((this.tablecrmp_etape_vente != null)) {
                this.tablecrmp_etape_vente.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsEtapeVente0";
            this.EnforceConstraints = true;
            this.tablecrmp_etape_vente = new crmp_etape_venteDataTable();
            base.Tables.Add(this.tablecrmp_etape_vente);
        }
        
        public delegate void crmp_etape_venteRowChangeEventHandler(object sender, crmp_etape_venteRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmp_etape_venteDataTable : global::System.Data.TypedTableBase<crmp_etape_venteRow> {
            
            public crmp_etape_venteDataTable() {
                this.TableName = "crmp_etape_vente";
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
            
            public crmp_etape_venteRow this[int index] {
                get {
                    return ((crmp_etape_venteRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_etape_venteRow(crmp_etape_venteRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_etape_venteRow Newcrmp_etape_venteRow() {
                return ((crmp_etape_venteRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_etape_venteDataTable cln = ((crmp_etape_venteDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_etape_venteDataTable();
            }
            
            internal void InitVars() {
            }
            
            private void InitClass() {
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmp_etape_venteRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_etape_venteRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmp_etape_venteRow : global::System.Data.DataRow {
            
            private crmp_etape_venteDataTable tablecrmp_etape_vente;
            
            internal crmp_etape_venteRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_etape_vente = ((crmp_etape_venteDataTable)(this.Table));
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmp_etape_venteRowChangeEvent : global::System.EventArgs {
            
            private crmp_etape_venteRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmp_etape_venteRowChangeEvent(crmp_etape_venteRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmp_etape_venteRow Row {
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
