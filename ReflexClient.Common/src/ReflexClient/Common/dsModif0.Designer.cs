#pragma warning disable 1591
// Generated from the parts' uses of dsModif0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsModif0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsModif0 : global::System.Data.DataSet {
        
        private crms_modifDataTable tablecrms_modif;
        
        public dsModif0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crms_modifDataTable crms_modif {
            get {
                return this.tablecrms_modif;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsModif0 cln = ((dsModif0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrms_modif = ((crms_modifDataTable)(base.Tables["crms_modif"]));
            if ((this.tablecrms_modif != null)) {
                this.tablecrms_modif.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsModif0";
            this.EnforceConstraints = true;
            this.tablecrms_modif = new crms_modifDataTable();
            base.Tables.Add(this.tablecrms_modif);
        }
        
        public delegate void crms_modifRowChangeEventHandler(object sender, crms_modifRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crms_modifDataTable : global::System.Data.TypedTableBase<crms_modifRow> {
            
            private global::System.Data.DataColumn columndate_modif;
            
            private global::System.Data.DataColumn columnid_cle_table;
            
            private global::System.Data.DataColumn columnid_colonne;
            
            private global::System.Data.DataColumn columnid_modif;
            
            private global::System.Data.DataColumn columnid_modif_histo;
            
            private global::System.Data.DataColumn columnid_session;
            
            private global::System.Data.DataColumn columnid_table;
            
            private global::System.Data.DataColumn columnnum_modif_session;
            
            private global::System.Data.DataColumn columnval_datetime;
            
            private global::System.Data.DataColumn columnval_datetime_apres;
            
            private global::System.Data.DataColumn columnval_datetime_avant;
            
            private global::System.Data.DataColumn columnval_entiere;
            
            private global::System.Data.DataColumn columnval_entiere_apres;
            
            private global::System.Data.DataColumn columnval_entiere_avant;
            
            private global::System.Data.DataColumn columnval_text;
            
            private global::System.Data.DataColumn columnval_text_apres;
            
            private global::System.Data.DataColumn columnval_text_avant;
            
            public crms_modifDataTable() {
                this.TableName = "crms_modif";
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
            
            public global::System.Data.DataColumn val_datetimeColumn {
                get {
                    return this.columnval_datetime;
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
            
            public global::System.Data.DataColumn val_entiereColumn {
                get {
                    return this.columnval_entiere;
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
            
            public global::System.Data.DataColumn val_textColumn {
                get {
                    return this.columnval_text;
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
            
            public crms_modifRow this[int index] {
                get {
                    return ((crms_modifRow)(this.Rows[index]));
                }
            }
            
            public void Addcrms_modifRow(crms_modifRow row) {
                this.Rows.Add(row);
            }
            
            public crms_modifRow Newcrms_modifRow() {
                return ((crms_modifRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crms_modifDataTable cln = ((crms_modifDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crms_modifDataTable();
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
                this.columnval_datetime = base.Columns["val_datetime"];
                this.columnval_datetime_apres = base.Columns["val_datetime_apres"];
                this.columnval_datetime_avant = base.Columns["val_datetime_avant"];
                this.columnval_entiere = base.Columns["val_entiere"];
                this.columnval_entiere_apres = base.Columns["val_entiere_apres"];
                this.columnval_entiere_avant = base.Columns["val_entiere_avant"];
                this.columnval_text = base.Columns["val_text"];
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
                this.columnval_datetime = new global::System.Data.DataColumn("val_datetime", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnval_datetime);
                this.columnval_datetime_apres = new global::System.Data.DataColumn("val_datetime_apres", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnval_datetime_apres);
                this.columnval_datetime_avant = new global::System.Data.DataColumn("val_datetime_avant", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnval_datetime_avant);
                this.columnval_entiere = new global::System.Data.DataColumn("val_entiere", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnval_entiere);
                this.columnval_entiere_apres = new global::System.Data.DataColumn("val_entiere_apres", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnval_entiere_apres);
                this.columnval_entiere_avant = new global::System.Data.DataColumn("val_entiere_avant", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnval_entiere_avant);
                this.columnval_text = new global::System.Data.DataColumn("val_text", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnval_text);
                this.columnval_text_apres = new global::System.Data.DataColumn("val_text_apres", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnval_text_apres);
                this.columnval_text_avant = new global::System.Data.DataColumn("val_text_avant", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnval_text_avant);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crms_modifRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crms_modifRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crms_modifRow : global::System.Data.DataRow {
            
            private crms_modifDataTable tablecrms_modif;
            
            internal crms_modifRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrms_modif = ((crms_modifDataTable)(this.Table));
            }
            
            public global::System.DateTime date_modif {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrms_modif.date_modifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_modif\' in table \'crms_modif\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_modif.date_modifColumn] = value;
                }
            }
            
            public int id_cle_table {
                get {
                    try {
                        return ((int)(this[this.tablecrms_modif.id_cle_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_cle_table\' in table \'crms_modif\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_modif.id_cle_tableColumn] = value;
                }
            }
            
            public int id_colonne {
                get {
                    try {
                        return ((int)(this[this.tablecrms_modif.id_colonneColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_colonne\' in table \'crms_modif\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_modif.id_colonneColumn] = value;
                }
            }
            
            public int id_modif {
                get {
                    try {
                        return ((int)(this[this.tablecrms_modif.id_modifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_modif\' in table \'crms_modif\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_modif.id_modifColumn] = value;
                }
            }
            
            public int id_modif_histo {
                get {
                    try {
                        return ((int)(this[this.tablecrms_modif.id_modif_histoColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_modif_histo\' in table \'crms_modif\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_modif.id_modif_histoColumn] = value;
                }
            }
            
            public int id_session {
                get {
                    try {
                        return ((int)(this[this.tablecrms_modif.id_sessionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_session\' in table \'crms_modif\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_modif.id_sessionColumn] = value;
                }
            }
            
            public short id_table {
                get {
                    try {
                        return ((short)(this[this.tablecrms_modif.id_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_table\' in table \'crms_modif\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_modif.id_tableColumn] = value;
                }
            }
            
            public int num_modif_session {
                get {
                    try {
                        return ((int)(this[this.tablecrms_modif.num_modif_sessionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'num_modif_session\' in table \'crms_modif\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_modif.num_modif_sessionColumn] = value;
                }
            }
            
            public global::System.DateTime val_datetime {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrms_modif.val_datetimeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_datetime\' in table \'crms_modif\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_modif.val_datetimeColumn] = value;
                }
            }
            
            public global::System.DateTime val_datetime_apres {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrms_modif.val_datetime_apresColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_datetime_apres\' in table \'crms_modif\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_modif.val_datetime_apresColumn] = value;
                }
            }
            
            public global::System.DateTime val_datetime_avant {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrms_modif.val_datetime_avantColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_datetime_avant\' in table \'crms_modif\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_modif.val_datetime_avantColumn] = value;
                }
            }
            
            public string val_entiere {
                get {
                    try {
                        return ((string)(this[this.tablecrms_modif.val_entiereColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_entiere\' in table \'crms_modif\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_modif.val_entiereColumn] = value;
                }
            }
            
            public string val_entiere_apres {
                get {
                    try {
                        return ((string)(this[this.tablecrms_modif.val_entiere_apresColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_entiere_apres\' in table \'crms_modif\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_modif.val_entiere_apresColumn] = value;
                }
            }
            
            public string val_entiere_avant {
                get {
                    try {
                        return ((string)(this[this.tablecrms_modif.val_entiere_avantColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_entiere_avant\' in table \'crms_modif\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_modif.val_entiere_avantColumn] = value;
                }
            }
            
            public string val_text {
                get {
                    try {
                        return ((string)(this[this.tablecrms_modif.val_textColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_text\' in table \'crms_modif\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_modif.val_textColumn] = value;
                }
            }
            
            public string val_text_apres {
                get {
                    try {
                        return ((string)(this[this.tablecrms_modif.val_text_apresColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_text_apres\' in table \'crms_modif\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_modif.val_text_apresColumn] = value;
                }
            }
            
            public string val_text_avant {
                get {
                    try {
                        return ((string)(this[this.tablecrms_modif.val_text_avantColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_text_avant\' in table \'crms_modif\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_modif.val_text_avantColumn] = value;
                }
            }
            
            public bool Isval_datetimeNull() {
                return this.IsNull(this.tablecrms_modif.val_datetimeColumn);
            }
            
            public bool Isval_entiereNull() {
                return this.IsNull(this.tablecrms_modif.val_entiereColumn);
            }
            
            public bool Isval_textNull() {
                return this.IsNull(this.tablecrms_modif.val_textColumn);
            }
            
            public void Setval_datetimeNull() {
                this[this.tablecrms_modif.val_datetimeColumn] = global::System.Convert.DBNull;
            }
            
            public void Setval_datetime_apresNull() {
                this[this.tablecrms_modif.val_datetime_apresColumn] = global::System.Convert.DBNull;
            }
            
            public void Setval_datetime_avantNull() {
                this[this.tablecrms_modif.val_datetime_avantColumn] = global::System.Convert.DBNull;
            }
            
            public void Setval_entiereNull() {
                this[this.tablecrms_modif.val_entiereColumn] = global::System.Convert.DBNull;
            }
            
            public void Setval_entiere_apresNull() {
                this[this.tablecrms_modif.val_entiere_apresColumn] = global::System.Convert.DBNull;
            }
            
            public void Setval_entiere_avantNull() {
                this[this.tablecrms_modif.val_entiere_avantColumn] = global::System.Convert.DBNull;
            }
            
            public void Setval_textNull() {
                this[this.tablecrms_modif.val_textColumn] = global::System.Convert.DBNull;
            }
            
            public void Setval_text_apresNull() {
                this[this.tablecrms_modif.val_text_apresColumn] = global::System.Convert.DBNull;
            }
            
            public void Setval_text_avantNull() {
                this[this.tablecrms_modif.val_text_avantColumn] = global::System.Convert.DBNull;
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crms_modifRowChangeEvent : global::System.EventArgs {
            
            private crms_modifRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crms_modifRowChangeEvent(crms_modifRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crms_modifRow Row {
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
