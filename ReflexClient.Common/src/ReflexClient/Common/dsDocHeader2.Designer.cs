#pragma warning disable 1591
// Generated from the parts' uses of dsDocHeader2.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsDocHeader2")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsDocHeader2 : global::System.Data.DataSet {
        
        private crmd_doc_headerDataTable tablecrmd_doc_header;
        
        public dsDocHeader2() {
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
            dsDocHeader2 cln = ((dsDocHeader2)(base.Clone()));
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
            this.DataSetName = "dsDocHeader2";
            this.EnforceConstraints = true;
            this.tablecrmd_doc_header = new crmd_doc_headerDataTable();
            base.Tables.Add(this.tablecrmd_doc_header);
        }
        
        public delegate void crmd_doc_headerRowChangeEventHandler(object sender, crmd_doc_headerRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_doc_headerDataTable : global::System.Data.TypedTableBase<crmd_doc_headerRow> {
            
            private global::System.Data.DataColumn columnfavori;
            
            private global::System.Data.DataColumn columnid_commercial;
            
            private global::System.Data.DataColumn columnid_commercial_2;
            
            private global::System.Data.DataColumn columnid_commercial_3;
            
            private global::System.Data.DataColumn columnid_doc;
            
            private global::System.Data.DataColumn columnid_user_creation;
            
            private global::System.Data.DataColumn columnid_user_table;
            
            public crmd_doc_headerDataTable() {
                this.TableName = "crmd_doc_header";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn favoriColumn {
                get {
                    return this.columnfavori;
                }
            }
            
            public global::System.Data.DataColumn id_commercialColumn {
                get {
                    return this.columnid_commercial;
                }
            }
            
            public global::System.Data.DataColumn id_commercial_2Column {
                get {
                    return this.columnid_commercial_2;
                }
            }
            
            public global::System.Data.DataColumn id_commercial_3Column {
                get {
                    return this.columnid_commercial_3;
                }
            }
            
            public global::System.Data.DataColumn id_docColumn {
                get {
                    return this.columnid_doc;
                }
            }
            
            public global::System.Data.DataColumn id_user_creationColumn {
                get {
                    return this.columnid_user_creation;
                }
            }
            
            public global::System.Data.DataColumn id_user_tableColumn {
                get {
                    return this.columnid_user_table;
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
                this.columnfavori = base.Columns["favori"];
                this.columnid_commercial = base.Columns["id_commercial"];
                this.columnid_commercial_2 = base.Columns["id_commercial_2"];
                this.columnid_commercial_3 = base.Columns["id_commercial_3"];
                this.columnid_doc = base.Columns["id_doc"];
                this.columnid_user_creation = base.Columns["id_user_creation"];
                this.columnid_user_table = base.Columns["id_user_table"];
            }
            
            private void InitClass() {
                this.columnfavori = new global::System.Data.DataColumn("favori", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnfavori);
                this.columnid_commercial = new global::System.Data.DataColumn("id_commercial", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_commercial);
                this.columnid_commercial_2 = new global::System.Data.DataColumn("id_commercial_2", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_commercial_2);
                this.columnid_commercial_3 = new global::System.Data.DataColumn("id_commercial_3", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_commercial_3);
                this.columnid_doc = new global::System.Data.DataColumn("id_doc", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_doc);
                this.columnid_user_creation = new global::System.Data.DataColumn("id_user_creation", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_creation);
                this.columnid_user_table = new global::System.Data.DataColumn("id_user_table", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_table);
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
            
            public bool favori {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_doc_header.favoriColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'favori\' in table \'crmd_doc_header\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_doc_header.favoriColumn] = value;
                }
            }
            
            public int id_commercial {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_doc_header.id_commercialColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_commercial\' in table \'crmd_doc_header\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_doc_header.id_commercialColumn] = value;
                }
            }
            
            public int id_commercial_2 {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_doc_header.id_commercial_2Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_commercial_2\' in table \'crmd_doc_header\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_doc_header.id_commercial_2Column] = value;
                }
            }
            
            public int id_commercial_3 {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_doc_header.id_commercial_3Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_commercial_3\' in table \'crmd_doc_header\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_doc_header.id_commercial_3Column] = value;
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
            
            public short id_user_table {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_doc_header.id_user_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user_table\' in table \'crmd_doc_header\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_doc_header.id_user_tableColumn] = value;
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
