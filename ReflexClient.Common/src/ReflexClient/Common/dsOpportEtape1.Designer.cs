#pragma warning disable 1591
// Generated from the parts' uses of dsOpportEtape1.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsOpportEtape1")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsOpportEtape1 : global::System.Data.DataSet {
        
        private crmd_opport_etapeDataTable tablecrmd_opport_etape;
        
        public dsOpportEtape1() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_opport_etapeDataTable crmd_opport_etape {
            get {
                return this.tablecrmd_opport_etape;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsOpportEtape1 cln = ((dsOpportEtape1)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmd_opport_etape = ((crmd_opport_etapeDataTable)(base.Tables["crmd_opport_etape"]));
            if ((this.tablecrmd_opport_etape != null)) {
                this.tablecrmd_opport_etape.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsOpportEtape1";
            this.EnforceConstraints = true;
            this.tablecrmd_opport_etape = new crmd_opport_etapeDataTable();
            base.Tables.Add(this.tablecrmd_opport_etape);
        }
        
        public delegate void crmd_opport_etapeRowChangeEventHandler(object sender, crmd_opport_etapeRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_opport_etapeDataTable : global::System.Data.TypedTableBase<crmd_opport_etapeRow> {
            private global::System.Data.DataColumn columnprobabilite;
            
            public global::System.Data.DataColumn probabiliteColumn {
                get {
                    return this.columnprobabilite;
                }
            }
            
            private global::System.Data.DataColumn columnnum_ordre;
            
            public global::System.Data.DataColumn num_ordreColumn {
                get {
                    return this.columnnum_ordre;
                }
            }
            
            
            private global::System.Data.DataColumn columndate_deb_etape;
            
            private global::System.Data.DataColumn columnetape_courante;
            
            private global::System.Data.DataColumn columnid_etape_vente;
            
            private global::System.Data.DataColumn columnid_opport_etape;
            
            private global::System.Data.DataColumn columnlib_etape_vente;
            
            private global::System.Data.DataColumn columnmemo_etape;
            
            public crmd_opport_etapeDataTable() {
                this.TableName = "crmd_opport_etape";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn date_deb_etapeColumn {
                get {
                    return this.columndate_deb_etape;
                }
            }
            
            public global::System.Data.DataColumn etape_couranteColumn {
                get {
                    return this.columnetape_courante;
                }
            }
            
            public global::System.Data.DataColumn id_etape_venteColumn {
                get {
                    return this.columnid_etape_vente;
                }
            }
            
            public global::System.Data.DataColumn id_opport_etapeColumn {
                get {
                    return this.columnid_opport_etape;
                }
            }
            
            public global::System.Data.DataColumn lib_etape_venteColumn {
                get {
                    return this.columnlib_etape_vente;
                }
            }
            
            public global::System.Data.DataColumn memo_etapeColumn {
                get {
                    return this.columnmemo_etape;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmd_opport_etapeRow this[int index] {
                get {
                    return ((crmd_opport_etapeRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_opport_etapeRow(crmd_opport_etapeRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_opport_etapeRow Newcrmd_opport_etapeRow() {
                return ((crmd_opport_etapeRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_opport_etapeDataTable cln = ((crmd_opport_etapeDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_opport_etapeDataTable();
            }
            
            internal void InitVars() {
                this.columnprobabilite = base.Columns["probabilite"];
                this.columnnum_ordre = base.Columns["num_ordre"];
                this.columndate_deb_etape = base.Columns["date_deb_etape"];
                this.columnetape_courante = base.Columns["etape_courante"];
                this.columnid_etape_vente = base.Columns["id_etape_vente"];
                this.columnid_opport_etape = base.Columns["id_opport_etape"];
                this.columnlib_etape_vente = base.Columns["lib_etape_vente"];
                this.columnmemo_etape = base.Columns["memo_etape"];
            }
            
            private void InitClass() {
                this.columnprobabilite = new global::System.Data.DataColumn("probabilite", typeof(decimal), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnprobabilite);
                this.columnnum_ordre = new global::System.Data.DataColumn("num_ordre", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnum_ordre);
                this.columndate_deb_etape = new global::System.Data.DataColumn("date_deb_etape", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_deb_etape);
                this.columnetape_courante = new global::System.Data.DataColumn("etape_courante", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnetape_courante);
                this.columnid_etape_vente = new global::System.Data.DataColumn("id_etape_vente", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_etape_vente);
                this.columnid_opport_etape = new global::System.Data.DataColumn("id_opport_etape", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_opport_etape);
                this.columnlib_etape_vente = new global::System.Data.DataColumn("lib_etape_vente", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_etape_vente);
                this.columnmemo_etape = new global::System.Data.DataColumn("memo_etape", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmemo_etape);
                this.PrimaryKey = new global::System.Data.DataColumn[] {
                        this.columnid_etape_vente};
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_opport_etapeRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmd_opport_etapeRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_opport_etapeRow : global::System.Data.DataRow {
            public decimal probabilite {
                get {
                    try {
                        return ((decimal)(this[this.tablecrmd_opport_etape.probabiliteColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'probabilite\' in table \'crmd_opport_etape\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_etape.probabiliteColumn] = value;
                }
            }
            
            public int num_ordre {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_etape.num_ordreColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'num_ordre\' in table \'crmd_opport_etape\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_etape.num_ordreColumn] = value;
                }
            }
            
            
            private crmd_opport_etapeDataTable tablecrmd_opport_etape;
            
            internal crmd_opport_etapeRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_opport_etape = ((crmd_opport_etapeDataTable)(this.Table));
            }
            
            public global::System.DateTime date_deb_etape {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_opport_etape.date_deb_etapeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_deb_etape\' in table \'crmd_opport_etape\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_etape.date_deb_etapeColumn] = value;
                }
            }
            
            public string etape_courante {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_opport_etape.etape_couranteColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'etape_courante\' in table \'crmd_opport_etape\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_etape.etape_couranteColumn] = value;
                }
            }
            
            public int id_etape_vente {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_etape.id_etape_venteColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_etape_vente\' in table \'crmd_opport_etape\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_etape.id_etape_venteColumn] = value;
                }
            }
            
            public int id_opport_etape {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_etape.id_opport_etapeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_opport_etape\' in table \'crmd_opport_etape\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_etape.id_opport_etapeColumn] = value;
                }
            }
            
            public string lib_etape_vente {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_opport_etape.lib_etape_venteColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_etape_vente\' in table \'crmd_opport_etape\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_etape.lib_etape_venteColumn] = value;
                }
            }
            
            public string memo_etape {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_opport_etape.memo_etapeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'memo_etape\' in table \'crmd_opport_etape\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_etape.memo_etapeColumn] = value;
                }
            }
            
            public bool Isdate_deb_etapeNull() {
                return this.IsNull(this.tablecrmd_opport_etape.date_deb_etapeColumn);
            }
            
            public bool Isid_opport_etapeNull() {
                return this.IsNull(this.tablecrmd_opport_etape.id_opport_etapeColumn);
            }
            
            public bool Ismemo_etapeNull() {
                return this.IsNull(this.tablecrmd_opport_etape.memo_etapeColumn);
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_opport_etapeRowChangeEvent : global::System.EventArgs {
            
            private crmd_opport_etapeRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_opport_etapeRowChangeEvent(crmd_opport_etapeRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_opport_etapeRow Row {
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
