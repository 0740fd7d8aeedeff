#pragma warning disable 1591
// Generated from the parts' uses of dsReference0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsReference0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsReference0 : global::System.Data.DataSet {
        
        private crmx_referenceDataTable tablecrmx_reference;
        
        public dsReference0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmx_referenceDataTable crmx_reference {
            get {
                return this.tablecrmx_reference;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsReference0 cln = ((dsReference0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmx_reference = ((crmx_referenceDataTable)(base.Tables["crmx_reference"]));
            if ((this.tablecrmx_reference != null)) {
                this.tablecrmx_reference.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsReference0";
            this.EnforceConstraints = true;
            this.tablecrmx_reference = new crmx_referenceDataTable();
            base.Tables.Add(this.tablecrmx_reference);
        }
        
        public delegate void crmx_referenceRowChangeEventHandler(object sender, crmx_referenceRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmx_referenceDataTable : global::System.Data.TypedTableBase<crmx_referenceRow> {
            
            private global::System.Data.DataColumn columnid_cle_table;
            
            private global::System.Data.DataColumn columnid_colonne;
            
            private global::System.Data.DataColumn columnid_modif;
            
            private global::System.Data.DataColumn columnid_session;
            
            private global::System.Data.DataColumn columnid_table;
            
            public crmx_referenceDataTable() {
                this.TableName = "crmx_reference";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_cle_tableColumn {
                get {
                    return this.columnid_cle_table;
                }
            }
            
            public global::System.Data.DataColumn id_colonneColumn {
                get {
                    return this.columnid_colonne;
                }
            }
            
            public global::System.Data.DataColumn id_modifColumn {
                get {
                    return this.columnid_modif;
                }
            }
            
            public global::System.Data.DataColumn id_sessionColumn {
                get {
                    return this.columnid_session;
                }
            }
            
            public global::System.Data.DataColumn id_tableColumn {
                get {
                    return this.columnid_table;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmx_referenceRow this[int index] {
                get {
                    return ((crmx_referenceRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmx_referenceRow(crmx_referenceRow row) {
                this.Rows.Add(row);
            }
            
            public crmx_referenceRow Newcrmx_referenceRow() {
                return ((crmx_referenceRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmx_referenceDataTable cln = ((crmx_referenceDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmx_referenceDataTable();
            }
            
            internal void InitVars() {
                this.columnid_cle_table = base.Columns["id_cle_table"];
                this.columnid_colonne = base.Columns["id_colonne"];
                this.columnid_modif = base.Columns["id_modif"];
                this.columnid_session = base.Columns["id_session"];
                this.columnid_table = base.Columns["id_table"];
            }
            
            private void InitClass() {
                this.columnid_cle_table = new global::System.Data.DataColumn("id_cle_table", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_cle_table);
                this.columnid_colonne = new global::System.Data.DataColumn("id_colonne", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_colonne);
                this.columnid_modif = new global::System.Data.DataColumn("id_modif", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_modif);
                this.columnid_session = new global::System.Data.DataColumn("id_session", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_session);
                this.columnid_table = new global::System.Data.DataColumn("id_table", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_table);
                this.PrimaryKey = new global::System.Data.DataColumn[] {
                        this.columnid_table,
                        this.columnid_cle_table,
                        this.columnid_colonne};
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmx_referenceRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmx_referenceRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmx_referenceRow : global::System.Data.DataRow {
            
            private crmx_referenceDataTable tablecrmx_reference;
            
            internal crmx_referenceRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmx_reference = ((crmx_referenceDataTable)(this.Table));
            }
            
            public int id_cle_table {
                get {
                    try {
                        return ((int)(this[this.tablecrmx_reference.id_cle_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_cle_table\' in table \'crmx_reference\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_reference.id_cle_tableColumn] = value;
                }
            }
            
            public int id_colonne {
                get {
                    try {
                        return ((int)(this[this.tablecrmx_reference.id_colonneColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_colonne\' in table \'crmx_reference\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_reference.id_colonneColumn] = value;
                }
            }
            
            public int id_modif {
                get {
                    try {
                        return ((int)(this[this.tablecrmx_reference.id_modifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_modif\' in table \'crmx_reference\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_reference.id_modifColumn] = value;
                }
            }
            
            public int id_session {
                get {
                    try {
                        return ((int)(this[this.tablecrmx_reference.id_sessionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_session\' in table \'crmx_reference\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_reference.id_sessionColumn] = value;
                }
            }
            
            public short id_table {
                get {
                    try {
                        return ((short)(this[this.tablecrmx_reference.id_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_table\' in table \'crmx_reference\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_reference.id_tableColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmx_referenceRowChangeEvent : global::System.EventArgs {
            
            private crmx_referenceRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmx_referenceRowChangeEvent(crmx_referenceRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmx_referenceRow Row {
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
