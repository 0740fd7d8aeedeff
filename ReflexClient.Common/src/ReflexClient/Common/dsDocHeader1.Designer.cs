#pragma warning disable 1591
// Generated from the parts' uses of dsDocHeader1.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsDocHeader1")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsDocHeader1 : global::System.Data.DataSet {
        
        private crmd_doc_headerDataTable tablecrmd_doc_header;
        
        public dsDocHeader1() {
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
            dsDocHeader1 cln = ((dsDocHeader1)(base.Clone()));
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
            this.DataSetName = "dsDocHeader1";
            this.EnforceConstraints = true;
            this.tablecrmd_doc_header = new crmd_doc_headerDataTable();
            base.Tables.Add(this.tablecrmd_doc_header);
        }
        
        public delegate void crmd_doc_headerRowChangeEventHandler(object sender, crmd_doc_headerRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_doc_headerDataTable : global::System.Data.TypedTableBase<crmd_doc_headerRow> {
            
            private global::System.Data.DataColumn columndate_creation;
            
            private global::System.Data.DataColumn columnextension_doc;
            
            private global::System.Data.DataColumn columnid_doc;
            
            private global::System.Data.DataColumn columnid_memo;
            
            private global::System.Data.DataColumn columnid_user_creation;
            
            private global::System.Data.DataColumn columnlib_user_creation;
            
            private global::System.Data.DataColumn columnnom_fichier;
            
            private global::System.Data.DataColumn columntaille_ori_ko;
            
            private global::System.Data.DataColumn columntaille_zip_body;
            
            public crmd_doc_headerDataTable() {
                this.TableName = "crmd_doc_header";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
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
            
            public global::System.Data.DataColumn id_user_creationColumn {
                get {
                    return this.columnid_user_creation;
                }
            }
            
            public global::System.Data.DataColumn lib_user_creationColumn {
                get {
                    return this.columnlib_user_creation;
                }
            }
            
            public global::System.Data.DataColumn nom_fichierColumn {
                get {
                    return this.columnnom_fichier;
                }
            }
            
            public global::System.Data.DataColumn taille_ori_koColumn {
                get {
                    return this.columntaille_ori_ko;
                }
            }
            
            public global::System.Data.DataColumn taille_zip_bodyColumn {
                get {
                    return this.columntaille_zip_body;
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
            
            public crmd_doc_headerRow FindByid_doc(int id_doc) {
                return ((crmd_doc_headerRow)(this.Rows.Find(new object[] {
                            id_doc})));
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
                this.columndate_creation = base.Columns["date_creation"];
                this.columnextension_doc = base.Columns["extension_doc"];
                this.columnid_doc = base.Columns["id_doc"];
                this.columnid_memo = base.Columns["id_memo"];
                this.columnid_user_creation = base.Columns["id_user_creation"];
                this.columnlib_user_creation = base.Columns["lib_user_creation"];
                this.columnnom_fichier = base.Columns["nom_fichier"];
                this.columntaille_ori_ko = base.Columns["taille_ori_ko"];
                this.columntaille_zip_body = base.Columns["taille_zip_body"];
            }
            
            private void InitClass() {
                this.columndate_creation = new global::System.Data.DataColumn("date_creation", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_creation);
                this.columnextension_doc = new global::System.Data.DataColumn("extension_doc", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnextension_doc);
                this.columnid_doc = new global::System.Data.DataColumn("id_doc", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_doc);
                this.columnid_memo = new global::System.Data.DataColumn("id_memo", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_memo);
                this.columnid_user_creation = new global::System.Data.DataColumn("id_user_creation", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_creation);
                this.columnlib_user_creation = new global::System.Data.DataColumn("lib_user_creation", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_user_creation);
                this.columnnom_fichier = new global::System.Data.DataColumn("nom_fichier", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnom_fichier);
                this.columntaille_ori_ko = new global::System.Data.DataColumn("taille_ori_ko", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columntaille_ori_ko);
                this.columntaille_zip_body = new global::System.Data.DataColumn("taille_zip_body", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columntaille_zip_body);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnid_doc}, true));
                this.columnid_doc.AllowDBNull = false;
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
            
            private crmd_doc_headerDataTable tablecrmd_doc_header;
            
            internal crmd_doc_headerRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_doc_header = ((crmd_doc_headerDataTable)(this.Table));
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
            
            public string lib_user_creation {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_doc_header.lib_user_creationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_user_creation\' in table \'crmd_doc_header\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_doc_header.lib_user_creationColumn] = value;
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
            
            public int taille_ori_ko {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_doc_header.taille_ori_koColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'taille_ori_ko\' in table \'crmd_doc_header\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_doc_header.taille_ori_koColumn] = value;
                }
            }
            
            public int taille_zip_body {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_doc_header.taille_zip_bodyColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'taille_zip_body\' in table \'crmd_doc_header\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_doc_header.taille_zip_bodyColumn] = value;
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
