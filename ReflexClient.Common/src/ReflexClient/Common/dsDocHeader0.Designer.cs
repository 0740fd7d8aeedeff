#pragma warning disable 1591
// Generated from the parts' uses of dsDocHeader0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsDocHeader0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsDocHeader0 : global::System.Data.DataSet {
        
        private crmd_doc_headerDataTable tablecrmd_doc_header;
        
        public dsDocHeader0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_doc_headerDataTable crmd_doc_header {
            get {
                return this.tablecrmd_doc_header;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsDocHeader0 cln = ((dsDocHeader0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmd_doc_header = ((crmd_doc_headerDataTable)(base.Tables["crmd_doc_header"]));
            if ((this.tablecrmd_doc_header != null)) {
                this.tablecrmd_doc_header.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsDocHeader0";
            this.EnforceConstraints = true;
            this.tablecrmd_doc_header = new crmd_doc_headerDataTable();
            base.Tables.Add(this.tablecrmd_doc_header);
        }
        
        public delegate void crmd_doc_headerRowChangeEventHandler(object sender, crmd_doc_headerRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_doc_headerDataTable : global::System.Data.TypedTableBase<crmd_doc_headerRow> {

            private global::System.Data.DataColumn columnid_env;

            public global::System.Data.DataColumn id_envColumn {
                get {
                    return this.columnid_env;
                }
            }
            
            private global::System.Data.DataColumn columnbody_epure;
            
            private global::System.Data.DataColumn columndate_consultation;
            
            private global::System.Data.DataColumn columndate_creation;
            
            private global::System.Data.DataColumn columnextension_doc;
            
            private global::System.Data.DataColumn columnid_cle_table;
            
            private global::System.Data.DataColumn columnid_doc;
            
            private global::System.Data.DataColumn columnid_memo;
            
            private global::System.Data.DataColumn columnid_table;
            
            private global::System.Data.DataColumn columnid_user_creation;
            
            private global::System.Data.DataColumn columnnom_fichier;
            
            private global::System.Data.DataColumn columntaille_ori;
            
            public crmd_doc_headerDataTable() {
                this.TableName = "crmd_doc_header";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn body_epureColumn {
                get {
                    return this.columnbody_epure;
                }
            }
            
            public global::System.Data.DataColumn date_consultationColumn {
                get {
                    return this.columndate_consultation;
                }
            }
            
            public global::System.Data.DataColumn date_creationColumn {
                get {
                    return this.columndate_creation;
                }
            }
            
            public global::System.Data.DataColumn extension_docColumn {
                get {
                    return this.columnextension_doc;
                }
            }
            
            public global::System.Data.DataColumn id_cle_tableColumn {
                get {
                    return this.columnid_cle_table;
                }
            }
            
            public global::System.Data.DataColumn id_docColumn {
                get {
                    return this.columnid_doc;
                }
            }
            
            public global::System.Data.DataColumn id_memoColumn {
                get {
                    return this.columnid_memo;
                }
            }
            
            public global::System.Data.DataColumn id_tableColumn {
                get {
                    return this.columnid_table;
                }
            }
            
            public global::System.Data.DataColumn id_user_creationColumn {
                get {
                    return this.columnid_user_creation;
                }
            }
            
            public global::System.Data.DataColumn nom_fichierColumn {
                get {
                    return this.columnnom_fichier;
                }
            }
            
            public global::System.Data.DataColumn taille_oriColumn {
                get {
                    return this.columntaille_ori;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmd_doc_headerRow this[int index] {
                get {
                    return ((crmd_doc_headerRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_doc_headerRow(crmd_doc_headerRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_doc_headerRow Newcrmd_doc_headerRow() {
                return ((crmd_doc_headerRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_doc_headerDataTable cln = ((crmd_doc_headerDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_doc_headerDataTable();
            }
            
            internal void InitVars() {
                this.columnbody_epure = base.Columns["body_epure"];
                this.columndate_consultation = base.Columns["date_consultation"];
                this.columndate_creation = base.Columns["date_creation"];
                this.columnextension_doc = base.Columns["extension_doc"];
                this.columnid_cle_table = base.Columns["id_cle_table"];
                this.columnid_doc = base.Columns["id_doc"];
                this.columnid_memo = base.Columns["id_memo"];
                this.columnid_table = base.Columns["id_table"];
                this.columnid_user_creation = base.Columns["id_user_creation"];
                this.columnnom_fichier = base.Columns["nom_fichier"];
                this.columntaille_ori = base.Columns["taille_ori"];
                this.columnid_env = base.Columns["id_env"];
            }
            
            private void InitClass() {
                this.columnbody_epure = new global::System.Data.DataColumn("body_epure", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnbody_epure);
                this.columndate_consultation = new global::System.Data.DataColumn("date_consultation", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_consultation);
                this.columndate_creation = new global::System.Data.DataColumn("date_creation", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_creation);
                this.columnextension_doc = new global::System.Data.DataColumn("extension_doc", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnextension_doc);
                this.columnid_cle_table = new global::System.Data.DataColumn("id_cle_table", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_cle_table);
                this.columnid_doc = new global::System.Data.DataColumn("id_doc", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_doc);
                this.columnid_memo = new global::System.Data.DataColumn("id_memo", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_memo);
                this.columnid_table = new global::System.Data.DataColumn("id_table", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_table);
                this.columnid_user_creation = new global::System.Data.DataColumn("id_user_creation", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_creation);
                this.columnnom_fichier = new global::System.Data.DataColumn("nom_fichier", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnom_fichier);
                this.columntaille_ori = new global::System.Data.DataColumn("taille_ori", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columntaille_ori);
                this.columnid_env = new global::System.Data.DataColumn("id_env", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_doc_headerRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmd_doc_headerRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_doc_headerRow : global::System.Data.DataRow {

            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_doc_header.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmd_doc_header\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_doc_header.id_envColumn] = value;
                }
            }
            
            private crmd_doc_headerDataTable tablecrmd_doc_header;
            
            internal crmd_doc_headerRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_doc_header = ((crmd_doc_headerDataTable)(this.Table));
            }
            
            public string body_epure {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_doc_header.body_epureColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'body_epure\' in table \'crmd_doc_header\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_doc_header.body_epureColumn] = value;
                }
            }
            
            public global::System.DateTime date_consultation {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_doc_header.date_consultationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_consultation\' in table \'crmd_doc_header\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_doc_header.date_consultationColumn] = value;
                }
            }
            
            public global::System.DateTime date_creation {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_doc_header.date_creationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_creation\' in table \'crmd_doc_header\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_doc_header.date_creationColumn] = value;
                }
            }
            
            public string extension_doc {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_doc_header.extension_docColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'extension_doc\' in table \'crmd_doc_header\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_doc_header.extension_docColumn] = value;
                }
            }
            
            public int id_cle_table {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_doc_header.id_cle_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_cle_table\' in table \'crmd_doc_header\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_doc_header.id_cle_tableColumn] = value;
                }
            }
            
            public int id_doc {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_doc_header.id_docColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_doc\' in table \'crmd_doc_header\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_doc_header.id_docColumn] = value;
                }
            }
            
            public int id_memo {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_doc_header.id_memoColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_memo\' in table \'crmd_doc_header\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_doc_header.id_memoColumn] = value;
                }
            }
            
            public short id_table {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_doc_header.id_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_table\' in table \'crmd_doc_header\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_doc_header.id_tableColumn] = value;
                }
            }
            
            public short id_user_creation {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_doc_header.id_user_creationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user_creation\' in table \'crmd_doc_header\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_doc_header.id_user_creationColumn] = value;
                }
            }
            
            public string nom_fichier {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_doc_header.nom_fichierColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'nom_fichier\' in table \'crmd_doc_header\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_doc_header.nom_fichierColumn] = value;
                }
            }
            
            public string taille_ori {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_doc_header.taille_oriColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'taille_ori\' in table \'crmd_doc_header\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_doc_header.taille_oriColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_doc_headerRowChangeEvent : global::System.EventArgs {
            
            private crmd_doc_headerRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_doc_headerRowChangeEvent(crmd_doc_headerRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_doc_headerRow Row {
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
