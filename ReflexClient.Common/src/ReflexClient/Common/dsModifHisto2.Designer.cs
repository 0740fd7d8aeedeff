#pragma warning disable 1591
// Generated from the parts' uses of dsModifHisto2.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsModifHisto2")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsModifHisto2 : global::System.Data.DataSet {
        
        private crmx_modif_histo_dDataTable tablecrmx_modif_histo_d;
        
        private crmx_modif_histo_eDataTable tablecrmx_modif_histo_e;
        
        public dsModifHisto2() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmx_modif_histo_dDataTable crmx_modif_histo_d {
            get {
                return this.tablecrmx_modif_histo_d;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmx_modif_histo_eDataTable crmx_modif_histo_e {
            get {
                return this.tablecrmx_modif_histo_e;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsModifHisto2 cln = ((dsModifHisto2)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmx_modif_histo_d = ((crmx_modif_histo_dDataTable)(base.Tables["crmx_modif_histo_d"]));
            if ((this.tablecrmx_modif_histo_d != null)) {
                this.tablecrmx_modif_histo_d.InitVars();
            }
            this.tablecrmx_modif_histo_e = ((crmx_modif_histo_eDataTable)(base.Tables["crmx_modif_histo_e"]));
            if ((this.tablecrmx_modif_histo_e != null)) {
                this.tablecrmx_modif_histo_e.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsModifHisto2";
            this.EnforceConstraints = true;
            this.tablecrmx_modif_histo_d = new crmx_modif_histo_dDataTable();
            base.Tables.Add(this.tablecrmx_modif_histo_d);
            this.tablecrmx_modif_histo_e = new crmx_modif_histo_eDataTable();
            base.Tables.Add(this.tablecrmx_modif_histo_e);
        }
        
        public delegate void crmx_modif_histo_dRowChangeEventHandler(object sender, crmx_modif_histo_dRowChangeEvent e);
        
        public delegate void crmx_modif_histo_eRowChangeEventHandler(object sender, crmx_modif_histo_eRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmx_modif_histo_dDataTable : global::System.Data.TypedTableBase<crmx_modif_histo_dRow> {

            private global::System.Data.DataColumn columnid_table;

            public global::System.Data.DataColumn id_tableColumn {
                get {
                    return this.columnid_table;
                }
            }

            private global::System.Data.DataColumn columnlib_colonne;

            public global::System.Data.DataColumn lib_colonneColumn {
                get {
                    return this.columnlib_colonne;
                }
            }
            
            private global::System.Data.DataColumn columndate_modif;
            
            private global::System.Data.DataColumn columnid_colonne;
            
            private global::System.Data.DataColumn columnid_session;
            
            public crmx_modif_histo_dDataTable() {
                this.TableName = "crmx_modif_histo_d";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn date_modifColumn {
                get {
                    return this.columndate_modif;
                }
            }
            
            public global::System.Data.DataColumn id_colonneColumn {
                get {
                    return this.columnid_colonne;
                }
            }
            
            public global::System.Data.DataColumn id_sessionColumn {
                get {
                    return this.columnid_session;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmx_modif_histo_dRow this[int index] {
                get {
                    return ((crmx_modif_histo_dRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmx_modif_histo_dRow(crmx_modif_histo_dRow row) {
                this.Rows.Add(row);
            }
            
            public crmx_modif_histo_dRow Newcrmx_modif_histo_dRow() {
                return ((crmx_modif_histo_dRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmx_modif_histo_dDataTable cln = ((crmx_modif_histo_dDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmx_modif_histo_dDataTable();
            }
            
            internal void InitVars() {
                this.columndate_modif = base.Columns["date_modif"];
                this.columnid_colonne = base.Columns["id_colonne"];
                this.columnid_session = base.Columns["id_session"];
                this.columnid_table = base.Columns["id_table"];
                this.columnlib_colonne = base.Columns["lib_colonne"];
            }
            
            private void InitClass() {
                this.columndate_modif = new global::System.Data.DataColumn("date_modif", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_modif);
                this.columnid_colonne = new global::System.Data.DataColumn("id_colonne", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_colonne);
                this.columnid_session = new global::System.Data.DataColumn("id_session", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_session);
                this.columnid_table = new global::System.Data.DataColumn("id_table", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_table);
                this.columnlib_colonne = new global::System.Data.DataColumn("lib_colonne", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_colonne);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmx_modif_histo_dRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmx_modif_histo_dRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmx_modif_histo_dRow : global::System.Data.DataRow {

            public short id_table {
                get {
                    try {
                        return ((short)(this[this.tablecrmx_modif_histo_d.id_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_table\' in table \'crmx_modif_histo_d\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_modif_histo_d.id_tableColumn] = value;
                }
            }

            public string lib_colonne {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_modif_histo_d.lib_colonneColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_colonne\' in table \'crmx_modif_histo_d\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_modif_histo_d.lib_colonneColumn] = value;
                }
            }
            
            private crmx_modif_histo_dDataTable tablecrmx_modif_histo_d;
            
            internal crmx_modif_histo_dRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmx_modif_histo_d = ((crmx_modif_histo_dDataTable)(this.Table));
            }
            
            public global::System.DateTime date_modif {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmx_modif_histo_d.date_modifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_modif\' in table \'crmx_modif_histo_d\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_modif_histo_d.date_modifColumn] = value;
                }
            }
            
            public int id_colonne {
                get {
                    try {
                        return ((int)(this[this.tablecrmx_modif_histo_d.id_colonneColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_colonne\' in table \'crmx_modif_histo_d\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_modif_histo_d.id_colonneColumn] = value;
                }
            }
            
            public int id_session {
                get {
                    try {
                        return ((int)(this[this.tablecrmx_modif_histo_d.id_sessionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_session\' in table \'crmx_modif_histo_d\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_modif_histo_d.id_sessionColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmx_modif_histo_dRowChangeEvent : global::System.EventArgs {
            
            private crmx_modif_histo_dRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmx_modif_histo_dRowChangeEvent(crmx_modif_histo_dRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmx_modif_histo_dRow Row {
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
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmx_modif_histo_eDataTable : global::System.Data.TypedTableBase<crmx_modif_histo_eRow> {

            private global::System.Data.DataColumn columnid_cle_table;

            public global::System.Data.DataColumn id_cle_tableColumn {
                get {
                    return this.columnid_cle_table;
                }
            }

            private global::System.Data.DataColumn columnid_table;

            public global::System.Data.DataColumn id_tableColumn {
                get {
                    return this.columnid_table;
                }
            }

            private global::System.Data.DataColumn columnlib_table;

            public global::System.Data.DataColumn lib_tableColumn {
                get {
                    return this.columnlib_table;
                }
            }

            private global::System.Data.DataColumn columnlib_Table_ID;

            public global::System.Data.DataColumn lib_Table_IDColumn {
                get {
                    return this.columnlib_Table_ID;
                }
            }
            
            private global::System.Data.DataColumn columnid_base;
            
            public crmx_modif_histo_eDataTable() {
                this.TableName = "crmx_modif_histo_e";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_baseColumn {
                get {
                    return this.columnid_base;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmx_modif_histo_eRow this[int index] {
                get {
                    return ((crmx_modif_histo_eRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmx_modif_histo_eRow(crmx_modif_histo_eRow row) {
                this.Rows.Add(row);
            }
            
            public crmx_modif_histo_eRow Newcrmx_modif_histo_eRow() {
                return ((crmx_modif_histo_eRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmx_modif_histo_eDataTable cln = ((crmx_modif_histo_eDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmx_modif_histo_eDataTable();
            }
            
            internal void InitVars() {
                this.columnid_base = base.Columns["id_base"];
                this.columnid_cle_table = base.Columns["id_cle_table"];
                this.columnid_table = base.Columns["id_table"];
                this.columnlib_table = base.Columns["lib_table"];
                this.columnlib_Table_ID = base.Columns["lib_Table_ID"];
            }
            
            private void InitClass() {
                this.columnid_base = new global::System.Data.DataColumn("id_base", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_base);
                this.columnid_cle_table = new global::System.Data.DataColumn("id_cle_table", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_cle_table);
                this.columnid_table = new global::System.Data.DataColumn("id_table", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_table);
                this.columnlib_table = new global::System.Data.DataColumn("lib_table", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_table);
                this.columnlib_Table_ID = new global::System.Data.DataColumn("lib_Table_ID", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_Table_ID);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmx_modif_histo_eRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmx_modif_histo_eRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmx_modif_histo_eRow : global::System.Data.DataRow {

            public int id_cle_table {
                get {
                    try {
                        return ((int)(this[this.tablecrmx_modif_histo_e.id_cle_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_cle_table\' in table \'crmx_modif_histo_e\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_modif_histo_e.id_cle_tableColumn] = value;
                }
            }

            public short id_table {
                get {
                    try {
                        return ((short)(this[this.tablecrmx_modif_histo_e.id_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_table\' in table \'crmx_modif_histo_e\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_modif_histo_e.id_tableColumn] = value;
                }
            }

            public string lib_table {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_modif_histo_e.lib_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_table\' in table \'crmx_modif_histo_e\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_modif_histo_e.lib_tableColumn] = value;
                }
            }

            public string lib_Table_ID {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_modif_histo_e.lib_Table_IDColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_Table_ID\' in table \'crmx_modif_histo_e\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_modif_histo_e.lib_Table_IDColumn] = value;
                }
            }
            
            private crmx_modif_histo_eDataTable tablecrmx_modif_histo_e;
            
            internal crmx_modif_histo_eRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmx_modif_histo_e = ((crmx_modif_histo_eDataTable)(this.Table));
            }
            
            public int id_base {
                get {
                    try {
                        return ((int)(this[this.tablecrmx_modif_histo_e.id_baseColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_base\' in table \'crmx_modif_histo_e\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_modif_histo_e.id_baseColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmx_modif_histo_eRowChangeEvent : global::System.EventArgs {
            
            private crmx_modif_histo_eRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmx_modif_histo_eRowChangeEvent(crmx_modif_histo_eRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmx_modif_histo_eRow Row {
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
