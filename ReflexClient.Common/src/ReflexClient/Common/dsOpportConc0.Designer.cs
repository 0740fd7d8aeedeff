#pragma warning disable 1591
// Generated from the parts' uses of dsOpportConc0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsOpportConc0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsOpportConc0 : global::System.Data.DataSet {
        
        private crmd_opport_concDataTable tablecrmd_opport_conc;
        
        public dsOpportConc0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_opport_concDataTable crmd_opport_conc {
            get {
                return this.tablecrmd_opport_conc;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsOpportConc0 cln = ((dsOpportConc0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmd_opport_conc = ((crmd_opport_concDataTable)(base.Tables["crmd_opport_conc"]));
            if ((this.tablecrmd_opport_conc != null)) {
                this.tablecrmd_opport_conc.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsOpportConc0";
            this.EnforceConstraints = true;
            this.tablecrmd_opport_conc = new crmd_opport_concDataTable();
            base.Tables.Add(this.tablecrmd_opport_conc);
        }
        
        public delegate void crmd_opport_concRowChangeEventHandler(object sender, crmd_opport_concRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_opport_concDataTable : global::System.Data.TypedTableBase<crmd_opport_concRow> {
            
            private global::System.Data.DataColumn columnannule;
            
            private global::System.Data.DataColumn columnid_contact;
            
            private global::System.Data.DataColumn columnid_env;
            
            private global::System.Data.DataColumn columnid_niv_concur;
            
            private global::System.Data.DataColumn columnid_opport;
            
            private global::System.Data.DataColumn columnid_opport_conc;
            
            private global::System.Data.DataColumn columnid_societe;
            
            private global::System.Data.DataColumn columnmemo_conc;
            
            private global::System.Data.DataColumn columnmontant_eval;
            
            private global::System.Data.DataColumn columnobjet_conc;
            
            public crmd_opport_concDataTable() {
                this.TableName = "crmd_opport_conc";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn annuleColumn {
                get {
                    return this.columnannule;
                }
            }
            
            public global::System.Data.DataColumn id_contactColumn {
                get {
                    return this.columnid_contact;
                }
            }
            
            public global::System.Data.DataColumn id_envColumn {
                get {
                    return this.columnid_env;
                }
            }
            
            public global::System.Data.DataColumn id_niv_concurColumn {
                get {
                    return this.columnid_niv_concur;
                }
            }
            
            public global::System.Data.DataColumn id_opportColumn {
                get {
                    return this.columnid_opport;
                }
            }
            
            public global::System.Data.DataColumn id_opport_concColumn {
                get {
                    return this.columnid_opport_conc;
                }
            }
            
            public global::System.Data.DataColumn id_societeColumn {
                get {
                    return this.columnid_societe;
                }
            }
            
            public global::System.Data.DataColumn memo_concColumn {
                get {
                    return this.columnmemo_conc;
                }
            }
            
            public global::System.Data.DataColumn montant_evalColumn {
                get {
                    return this.columnmontant_eval;
                }
            }
            
            public global::System.Data.DataColumn objet_concColumn {
                get {
                    return this.columnobjet_conc;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmd_opport_concRow this[int index] {
                get {
                    return ((crmd_opport_concRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_opport_concRow(crmd_opport_concRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_opport_concRow Newcrmd_opport_concRow() {
                return ((crmd_opport_concRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_opport_concDataTable cln = ((crmd_opport_concDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_opport_concDataTable();
            }
            
            internal void InitVars() {
                this.columnannule = base.Columns["annule"];
                this.columnid_contact = base.Columns["id_contact"];
                this.columnid_env = base.Columns["id_env"];
                this.columnid_niv_concur = base.Columns["id_niv_concur"];
                this.columnid_opport = base.Columns["id_opport"];
                this.columnid_opport_conc = base.Columns["id_opport_conc"];
                this.columnid_societe = base.Columns["id_societe"];
                this.columnmemo_conc = base.Columns["memo_conc"];
                this.columnmontant_eval = base.Columns["montant_eval"];
                this.columnobjet_conc = base.Columns["objet_conc"];
            }
            
            private void InitClass() {
                this.columnannule = new global::System.Data.DataColumn("annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannule);
                this.columnid_contact = new global::System.Data.DataColumn("id_contact", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_contact);
                this.columnid_env = new global::System.Data.DataColumn("id_env", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
                this.columnid_niv_concur = new global::System.Data.DataColumn("id_niv_concur", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_niv_concur);
                this.columnid_opport = new global::System.Data.DataColumn("id_opport", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_opport);
                this.columnid_opport_conc = new global::System.Data.DataColumn("id_opport_conc", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_opport_conc);
                this.columnid_societe = new global::System.Data.DataColumn("id_societe", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_societe);
                this.columnmemo_conc = new global::System.Data.DataColumn("memo_conc", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmemo_conc);
                this.columnmontant_eval = new global::System.Data.DataColumn("montant_eval", typeof(decimal), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmontant_eval);
                this.columnobjet_conc = new global::System.Data.DataColumn("objet_conc", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnobjet_conc);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_opport_concRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmd_opport_concRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_opport_concRow : global::System.Data.DataRow {
            
            private crmd_opport_concDataTable tablecrmd_opport_conc;
            
            internal crmd_opport_concRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_opport_conc = ((crmd_opport_concDataTable)(this.Table));
            }
            
            public bool annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_opport_conc.annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annule\' in table \'crmd_opport_conc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_conc.annuleColumn] = value;
                }
            }
            
            public int id_contact {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_conc.id_contactColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_contact\' in table \'crmd_opport_conc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_conc.id_contactColumn] = value;
                }
            }
            
            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_opport_conc.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmd_opport_conc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_conc.id_envColumn] = value;
                }
            }
            
            public int id_niv_concur {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_conc.id_niv_concurColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_niv_concur\' in table \'crmd_opport_conc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_conc.id_niv_concurColumn] = value;
                }
            }
            
            public int id_opport {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_conc.id_opportColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_opport\' in table \'crmd_opport_conc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_conc.id_opportColumn] = value;
                }
            }
            
            public int id_opport_conc {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_conc.id_opport_concColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_opport_conc\' in table \'crmd_opport_conc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_conc.id_opport_concColumn] = value;
                }
            }
            
            public int id_societe {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_conc.id_societeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_societe\' in table \'crmd_opport_conc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_conc.id_societeColumn] = value;
                }
            }
            
            public string memo_conc {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_opport_conc.memo_concColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'memo_conc\' in table \'crmd_opport_conc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_conc.memo_concColumn] = value;
                }
            }
            
            public decimal montant_eval {
                get {
                    try {
                        return ((decimal)(this[this.tablecrmd_opport_conc.montant_evalColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'montant_eval\' in table \'crmd_opport_conc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_conc.montant_evalColumn] = value;
                }
            }
            
            public string objet_conc {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_opport_conc.objet_concColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'objet_conc\' in table \'crmd_opport_conc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_conc.objet_concColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_opport_concRowChangeEvent : global::System.EventArgs {
            
            private crmd_opport_concRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_opport_concRowChangeEvent(crmd_opport_concRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_opport_concRow Row {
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
