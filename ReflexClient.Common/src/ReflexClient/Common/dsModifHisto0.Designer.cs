#pragma warning disable 1591
// Generated from the parts' uses of dsModifHisto0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsModifHisto0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsModifHisto0 : global::System.Data.DataSet {
        
        private crmx_modif_histoDataTable tablecrmx_modif_histo;
        
        public dsModifHisto0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmx_modif_histoDataTable crmx_modif_histo {
            get {
                return this.tablecrmx_modif_histo;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsModifHisto0 cln = ((dsModifHisto0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmx_modif_histo = ((crmx_modif_histoDataTable)(base.Tables["crmx_modif_histo"]));
            if ((this.tablecrmx_modif_histo != null)) {
                this.tablecrmx_modif_histo.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsModifHisto0";
            this.EnforceConstraints = true;
            this.tablecrmx_modif_histo = new crmx_modif_histoDataTable();
            base.Tables.Add(this.tablecrmx_modif_histo);
        }
        
        public delegate void crmx_modif_histoRowChangeEventHandler(object sender, crmx_modif_histoRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmx_modif_histoDataTable : global::System.Data.TypedTableBase<crmx_modif_histoRow> {
            
            private global::System.Data.DataColumn columndate_modif;
            
            private global::System.Data.DataColumn columnid_cle_table;
            
            private global::System.Data.DataColumn columnid_colonne;
            
            private global::System.Data.DataColumn columnid_modif;
            
            private global::System.Data.DataColumn columnid_modif_histo;
            
            private global::System.Data.DataColumn columnid_session;
            
            private global::System.Data.DataColumn columnid_table;
            
            private global::System.Data.DataColumn columnnum_modif_session;
            
            private global::System.Data.DataColumn columnval_datetime_apres;
            
            private global::System.Data.DataColumn columnval_datetime_avant;
            
            private global::System.Data.DataColumn columnval_entiere_apres;
            
            private global::System.Data.DataColumn columnval_entiere_avant;
            
            private global::System.Data.DataColumn columnval_text_apres;
            
            private global::System.Data.DataColumn columnval_text_avant;
            
            public crmx_modif_histoDataTable() {
                this.TableName = "crmx_modif_histo";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn date_modifColumn {
                get {
                    return this.columndate_modif;
                }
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
            
            public global::System.Data.DataColumn id_modif_histoColumn {
                get {
                    return this.columnid_modif_histo;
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
            
            public global::System.Data.DataColumn num_modif_sessionColumn {
                get {
                    return this.columnnum_modif_session;
                }
            }
            
            public global::System.Data.DataColumn val_datetime_apresColumn {
                get {
                    return this.columnval_datetime_apres;
                }
            }
            
            public global::System.Data.DataColumn val_datetime_avantColumn {
                get {
                    return this.columnval_datetime_avant;
                }
            }
            
            public global::System.Data.DataColumn val_entiere_apresColumn {
                get {
                    return this.columnval_entiere_apres;
                }
            }
            
            public global::System.Data.DataColumn val_entiere_avantColumn {
                get {
                    return this.columnval_entiere_avant;
                }
            }
            
            public global::System.Data.DataColumn val_text_apresColumn {
                get {
                    return this.columnval_text_apres;
                }
            }
            
            public global::System.Data.DataColumn val_text_avantColumn {
                get {
                    return this.columnval_text_avant;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmx_modif_histoRow this[int index] {
                get {
                    return ((crmx_modif_histoRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmx_modif_histoRow(crmx_modif_histoRow row) {
                this.Rows.Add(row);
            }
            
            public crmx_modif_histoRow Newcrmx_modif_histoRow() {
                return ((crmx_modif_histoRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmx_modif_histoDataTable cln = ((crmx_modif_histoDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmx_modif_histoDataTable();
            }
            
            internal void InitVars() {
                this.columndate_modif = base.Columns["date_modif"];
                this.columnid_cle_table = base.Columns["id_cle_table"];
                this.columnid_colonne = base.Columns["id_colonne"];
                this.columnid_modif = base.Columns["id_modif"];
                this.columnid_modif_histo = base.Columns["id_modif_histo"];
                this.columnid_session = base.Columns["id_session"];
                this.columnid_table = base.Columns["id_table"];
                this.columnnum_modif_session = base.Columns["num_modif_session"];
                this.columnval_datetime_apres = base.Columns["val_datetime_apres"];
                this.columnval_datetime_avant = base.Columns["val_datetime_avant"];
                this.columnval_entiere_apres = base.Columns["val_entiere_apres"];
                this.columnval_entiere_avant = base.Columns["val_entiere_avant"];
                this.columnval_text_apres = base.Columns["val_text_apres"];
                this.columnval_text_avant = base.Columns["val_text_avant"];
            }
            
            private void InitClass() {
                this.columndate_modif = new global::System.Data.DataColumn("date_modif", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_modif);
                this.columnid_cle_table = new global::System.Data.DataColumn("id_cle_table", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_cle_table);
                this.columnid_colonne = new global::System.Data.DataColumn("id_colonne", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_colonne);
                this.columnid_modif = new global::System.Data.DataColumn("id_modif", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_modif);
                this.columnid_modif_histo = new global::System.Data.DataColumn("id_modif_histo", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_modif_histo);
                this.columnid_session = new global::System.Data.DataColumn("id_session", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_session);
                this.columnid_table = new global::System.Data.DataColumn("id_table", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_table);
                this.columnnum_modif_session = new global::System.Data.DataColumn("num_modif_session", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnum_modif_session);
                this.columnval_datetime_apres = new global::System.Data.DataColumn("val_datetime_apres", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnval_datetime_apres);
                this.columnval_datetime_avant = new global::System.Data.DataColumn("val_datetime_avant", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnval_datetime_avant);
                this.columnval_entiere_apres = new global::System.Data.DataColumn("val_entiere_apres", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnval_entiere_apres);
                this.columnval_entiere_avant = new global::System.Data.DataColumn("val_entiere_avant", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnval_entiere_avant);
                this.columnval_text_apres = new global::System.Data.DataColumn("val_text_apres", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnval_text_apres);
                this.columnval_text_avant = new global::System.Data.DataColumn("val_text_avant", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnval_text_avant);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmx_modif_histoRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmx_modif_histoRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmx_modif_histoRow : global::System.Data.DataRow {
            
            private crmx_modif_histoDataTable tablecrmx_modif_histo;
            
            internal crmx_modif_histoRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmx_modif_histo = ((crmx_modif_histoDataTable)(this.Table));
            }
            
            public global::System.DateTime date_modif {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmx_modif_histo.date_modifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_modif\' in table \'crmx_modif_histo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_modif_histo.date_modifColumn] = value;
                }
            }
            
            public int id_cle_table {
                get {
                    try {
                        return ((int)(this[this.tablecrmx_modif_histo.id_cle_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_cle_table\' in table \'crmx_modif_histo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_modif_histo.id_cle_tableColumn] = value;
                }
            }
            
            public int id_colonne {
                get {
                    try {
                        return ((int)(this[this.tablecrmx_modif_histo.id_colonneColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_colonne\' in table \'crmx_modif_histo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_modif_histo.id_colonneColumn] = value;
                }
            }
            
            public int id_modif {
                get {
                    try {
                        return ((int)(this[this.tablecrmx_modif_histo.id_modifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_modif\' in table \'crmx_modif_histo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_modif_histo.id_modifColumn] = value;
                }
            }
            
            public int id_modif_histo {
                get {
                    try {
                        return ((int)(this[this.tablecrmx_modif_histo.id_modif_histoColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_modif_histo\' in table \'crmx_modif_histo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_modif_histo.id_modif_histoColumn] = value;
                }
            }
            
            public int id_session {
                get {
                    try {
                        return ((int)(this[this.tablecrmx_modif_histo.id_sessionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_session\' in table \'crmx_modif_histo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_modif_histo.id_sessionColumn] = value;
                }
            }
            
            public short id_table {
                get {
                    try {
                        return ((short)(this[this.tablecrmx_modif_histo.id_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_table\' in table \'crmx_modif_histo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_modif_histo.id_tableColumn] = value;
                }
            }
            
            public int num_modif_session {
                get {
                    try {
                        return ((int)(this[this.tablecrmx_modif_histo.num_modif_sessionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'num_modif_session\' in table \'crmx_modif_histo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_modif_histo.num_modif_sessionColumn] = value;
                }
            }
            
            public global::System.DateTime val_datetime_apres {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmx_modif_histo.val_datetime_apresColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_datetime_apres\' in table \'crmx_modif_histo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_modif_histo.val_datetime_apresColumn] = value;
                }
            }
            
            public global::System.DateTime val_datetime_avant {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmx_modif_histo.val_datetime_avantColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_datetime_avant\' in table \'crmx_modif_histo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_modif_histo.val_datetime_avantColumn] = value;
                }
            }
            
            public string val_entiere_apres {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_modif_histo.val_entiere_apresColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_entiere_apres\' in table \'crmx_modif_histo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_modif_histo.val_entiere_apresColumn] = value;
                }
            }
            
            public string val_entiere_avant {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_modif_histo.val_entiere_avantColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_entiere_avant\' in table \'crmx_modif_histo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_modif_histo.val_entiere_avantColumn] = value;
                }
            }
            
            public string val_text_apres {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_modif_histo.val_text_apresColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_text_apres\' in table \'crmx_modif_histo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_modif_histo.val_text_apresColumn] = value;
                }
            }
            
            public string val_text_avant {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_modif_histo.val_text_avantColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_text_avant\' in table \'crmx_modif_histo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_modif_histo.val_text_avantColumn] = value;
                }
            }
            
            public void Setval_datetime_apresNull() {
                this[this.tablecrmx_modif_histo.val_datetime_apresColumn] = global::System.Convert.DBNull;
            }
            
            public void Setval_datetime_avantNull() {
                this[this.tablecrmx_modif_histo.val_datetime_avantColumn] = global::System.Convert.DBNull;
            }
            
            public void Setval_entiere_apresNull() {
                this[this.tablecrmx_modif_histo.val_entiere_apresColumn] = global::System.Convert.DBNull;
            }
            
            public void Setval_entiere_avantNull() {
                this[this.tablecrmx_modif_histo.val_entiere_avantColumn] = global::System.Convert.DBNull;
            }
            
            public void Setval_text_apresNull() {
                this[this.tablecrmx_modif_histo.val_text_apresColumn] = global::System.Convert.DBNull;
            }
            
            public void Setval_text_avantNull() {
                this[this.tablecrmx_modif_histo.val_text_avantColumn] = global::System.Convert.DBNull;
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmx_modif_histoRowChangeEvent : global::System.EventArgs {
            
            private crmx_modif_histoRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmx_modif_histoRowChangeEvent(crmx_modif_histoRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmx_modif_histoRow Row {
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
