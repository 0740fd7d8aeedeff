#pragma warning disable 1591
// Generated from the parts' uses of dsOpportPart0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsOpportPart0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsOpportPart0 : global::System.Data.DataSet {
        
        private crmd_opport_partDataTable tablecrmd_opport_part;
        
        public dsOpportPart0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_opport_partDataTable crmd_opport_part {
            get {
                return this.tablecrmd_opport_part;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsOpportPart0 cln = ((dsOpportPart0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmd_opport_part = ((crmd_opport_partDataTable)(base.Tables["crmd_opport_part"]));
            if ((this.tablecrmd_opport_part != null)) {
                this.tablecrmd_opport_part.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsOpportPart0";
            this.EnforceConstraints = true;
            this.tablecrmd_opport_part = new crmd_opport_partDataTable();
            base.Tables.Add(this.tablecrmd_opport_part);
        }
        
        public delegate void crmd_opport_partRowChangeEventHandler(object sender, crmd_opport_partRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_opport_partDataTable : global::System.Data.TypedTableBase<crmd_opport_partRow> {
            
            private global::System.Data.DataColumn columnannule;
            
            private global::System.Data.DataColumn columnid_contact;
            
            private global::System.Data.DataColumn columnid_env;
            
            private global::System.Data.DataColumn columnid_opport;
            
            private global::System.Data.DataColumn columnid_opport_part;
            
            private global::System.Data.DataColumn columnid_societe;
            
            private global::System.Data.DataColumn columnmemo_part;
            
            private global::System.Data.DataColumn columnobjet_part;
            
            public crmd_opport_partDataTable() {
                this.TableName = "crmd_opport_part";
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
            
            public global::System.Data.DataColumn id_opportColumn {
                get {
                    return this.columnid_opport;
                }
            }
            
            public global::System.Data.DataColumn id_opport_partColumn {
                get {
                    return this.columnid_opport_part;
                }
            }
            
            public global::System.Data.DataColumn id_societeColumn {
                get {
                    return this.columnid_societe;
                }
            }
            
            public global::System.Data.DataColumn memo_partColumn {
                get {
                    return this.columnmemo_part;
                }
            }
            
            public global::System.Data.DataColumn objet_partColumn {
                get {
                    return this.columnobjet_part;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmd_opport_partRow this[int index] {
                get {
                    return ((crmd_opport_partRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_opport_partRow(crmd_opport_partRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_opport_partRow Newcrmd_opport_partRow() {
                return ((crmd_opport_partRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_opport_partDataTable cln = ((crmd_opport_partDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_opport_partDataTable();
            }
            
            internal void InitVars() {
                this.columnannule = base.Columns["annule"];
                this.columnid_contact = base.Columns["id_contact"];
                this.columnid_env = base.Columns["id_env"];
                this.columnid_opport = base.Columns["id_opport"];
                this.columnid_opport_part = base.Columns["id_opport_part"];
                this.columnid_societe = base.Columns["id_societe"];
                this.columnmemo_part = base.Columns["memo_part"];
                this.columnobjet_part = base.Columns["objet_part"];
            }
            
            private void InitClass() {
                this.columnannule = new global::System.Data.DataColumn("annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannule);
                this.columnid_contact = new global::System.Data.DataColumn("id_contact", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_contact);
                this.columnid_env = new global::System.Data.DataColumn("id_env", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
                this.columnid_opport = new global::System.Data.DataColumn("id_opport", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_opport);
                this.columnid_opport_part = new global::System.Data.DataColumn("id_opport_part", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_opport_part);
                this.columnid_societe = new global::System.Data.DataColumn("id_societe", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_societe);
                this.columnmemo_part = new global::System.Data.DataColumn("memo_part", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmemo_part);
                this.columnobjet_part = new global::System.Data.DataColumn("objet_part", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnobjet_part);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_opport_partRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmd_opport_partRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_opport_partRow : global::System.Data.DataRow {
            
            private crmd_opport_partDataTable tablecrmd_opport_part;
            
            internal crmd_opport_partRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_opport_part = ((crmd_opport_partDataTable)(this.Table));
            }
            
            public bool annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_opport_part.annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annule\' in table \'crmd_opport_part\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_part.annuleColumn] = value;
                }
            }
            
            public int id_contact {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_part.id_contactColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_contact\' in table \'crmd_opport_part\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_part.id_contactColumn] = value;
                }
            }
            
            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_opport_part.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmd_opport_part\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_part.id_envColumn] = value;
                }
            }
            
            public int id_opport {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_part.id_opportColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_opport\' in table \'crmd_opport_part\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_part.id_opportColumn] = value;
                }
            }
            
            public int id_opport_part {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_part.id_opport_partColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_opport_part\' in table \'crmd_opport_part\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_part.id_opport_partColumn] = value;
                }
            }
            
            public int id_societe {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_part.id_societeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_societe\' in table \'crmd_opport_part\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_part.id_societeColumn] = value;
                }
            }
            
            public string memo_part {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_opport_part.memo_partColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'memo_part\' in table \'crmd_opport_part\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_part.memo_partColumn] = value;
                }
            }
            
            public string objet_part {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_opport_part.objet_partColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'objet_part\' in table \'crmd_opport_part\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_part.objet_partColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_opport_partRowChangeEvent : global::System.EventArgs {
            
            private crmd_opport_partRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_opport_partRowChangeEvent(crmd_opport_partRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_opport_partRow Row {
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
