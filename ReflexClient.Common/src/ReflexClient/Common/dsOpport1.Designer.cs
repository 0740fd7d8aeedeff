#pragma warning disable 1591
// Generated from the parts' uses of dsOpport1.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsOpport1")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsOpport1 : global::System.Data.DataSet {
        
        private crmd_opport_infoDataTable tablecrmd_opport_info;
        
        public dsOpport1() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_opport_infoDataTable crmd_opport_info {
            get {
                return this.tablecrmd_opport_info;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsOpport1 cln = ((dsOpport1)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmd_opport_info = ((crmd_opport_infoDataTable)(base.Tables["crmd_opport_info"]));
            if ((this.tablecrmd_opport_info != null)) {
                this.tablecrmd_opport_info.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsOpport1";
            this.EnforceConstraints = true;
            this.tablecrmd_opport_info = new crmd_opport_infoDataTable();
            base.Tables.Add(this.tablecrmd_opport_info);
        }
        
        public delegate void crmd_opport_infoRowChangeEventHandler(object sender, crmd_opport_infoRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_opport_infoDataTable : global::System.Data.TypedTableBase<crmd_opport_infoRow> {

            private global::System.Data.DataColumn columnid_etat_opport;

            public global::System.Data.DataColumn id_etat_opportColumn {
                get {
                    return this.columnid_etat_opport;
                }
            }
            
            private global::System.Data.DataColumn columnid_opport;
            
            private global::System.Data.DataColumn columnlib_etat_opport;
            
            private global::System.Data.DataColumn columnmontant;
            
            private global::System.Data.DataColumn columnmontant_pondere;
            
            private global::System.Data.DataColumn columnobjet;
            
            private global::System.Data.DataColumn columnprobabilite;
            
            private global::System.Data.DataColumn columnrang;
            
            public crmd_opport_infoDataTable() {
                this.TableName = "crmd_opport_info";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_opportColumn {
                get {
                    return this.columnid_opport;
                }
            }
            
            public global::System.Data.DataColumn lib_etat_opportColumn {
                get {
                    return this.columnlib_etat_opport;
                }
            }
            
            public global::System.Data.DataColumn montantColumn {
                get {
                    return this.columnmontant;
                }
            }
            
            public global::System.Data.DataColumn montant_pondereColumn {
                get {
                    return this.columnmontant_pondere;
                }
            }
            
            public global::System.Data.DataColumn objetColumn {
                get {
                    return this.columnobjet;
                }
            }
            
            public global::System.Data.DataColumn probabiliteColumn {
                get {
                    return this.columnprobabilite;
                }
            }
            
            public global::System.Data.DataColumn rangColumn {
                get {
                    return this.columnrang;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmd_opport_infoRow this[int index] {
                get {
                    return ((crmd_opport_infoRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_opport_infoRow(crmd_opport_infoRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_opport_infoRow Newcrmd_opport_infoRow() {
                return ((crmd_opport_infoRow)(this.NewRow()));
            }
            
            public crmd_opport_infoRow FindByid_opport(int id_opport) {
                return ((crmd_opport_infoRow)(this.Rows.Find(new object[] {
                            id_opport})));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_opport_infoDataTable cln = ((crmd_opport_infoDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_opport_infoDataTable();
            }
            
            internal void InitVars() {
                this.columnid_opport = base.Columns["id_opport"];
                this.columnlib_etat_opport = base.Columns["lib_etat_opport"];
                this.columnmontant = base.Columns["montant"];
                this.columnmontant_pondere = base.Columns["montant_pondere"];
                this.columnobjet = base.Columns["objet"];
                this.columnprobabilite = base.Columns["probabilite"];
                this.columnrang = base.Columns["rang"];
                this.columnid_etat_opport = base.Columns["id_etat_opport"];
            }
            
            private void InitClass() {
                this.columnid_opport = new global::System.Data.DataColumn("id_opport", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_opport);
                this.columnlib_etat_opport = new global::System.Data.DataColumn("lib_etat_opport", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_etat_opport);
                this.columnmontant = new global::System.Data.DataColumn("montant", typeof(decimal), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmontant);
                this.columnmontant_pondere = new global::System.Data.DataColumn("montant_pondere", typeof(decimal), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmontant_pondere);
                this.columnobjet = new global::System.Data.DataColumn("objet", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnobjet);
                this.columnprobabilite = new global::System.Data.DataColumn("probabilite", typeof(decimal), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnprobabilite);
                this.columnrang = new global::System.Data.DataColumn("rang", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnrang);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnid_opport}, true));
                this.columnid_opport.AllowDBNull = false;
                this.columnid_etat_opport = new global::System.Data.DataColumn("id_etat_opport", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_etat_opport);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_opport_infoRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmd_opport_infoRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_opport_infoRow : global::System.Data.DataRow {

            public int id_etat_opport {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_info.id_etat_opportColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_etat_opport\' in table \'crmd_opport_info\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_info.id_etat_opportColumn] = value;
                }
            }
            
            private crmd_opport_infoDataTable tablecrmd_opport_info;
            
            internal crmd_opport_infoRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_opport_info = ((crmd_opport_infoDataTable)(this.Table));
            }
            
            public int id_opport {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_info.id_opportColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_opport\' in table \'crmd_opport_info\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_info.id_opportColumn] = value;
                }
            }
            
            public string lib_etat_opport {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_opport_info.lib_etat_opportColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_etat_opport\' in table \'crmd_opport_info\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_info.lib_etat_opportColumn] = value;
                }
            }
            
            public decimal montant {
                get {
                    try {
                        return ((decimal)(this[this.tablecrmd_opport_info.montantColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'montant\' in table \'crmd_opport_info\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_info.montantColumn] = value;
                }
            }
            
            public decimal montant_pondere {
                get {
                    try {
                        return ((decimal)(this[this.tablecrmd_opport_info.montant_pondereColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'montant_pondere\' in table \'crmd_opport_info\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_info.montant_pondereColumn] = value;
                }
            }
            
            public string objet {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_opport_info.objetColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'objet\' in table \'crmd_opport_info\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_info.objetColumn] = value;
                }
            }
            
            public decimal probabilite {
                get {
                    try {
                        return ((decimal)(this[this.tablecrmd_opport_info.probabiliteColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'probabilite\' in table \'crmd_opport_info\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_info.probabiliteColumn] = value;
                }
            }
            
            public int rang {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_info.rangColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'rang\' in table \'crmd_opport_info\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_info.rangColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_opport_infoRowChangeEvent : global::System.EventArgs {
            
            private crmd_opport_infoRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_opport_infoRowChangeEvent(crmd_opport_infoRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_opport_infoRow Row {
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
