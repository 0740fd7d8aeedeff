#pragma warning disable 1591
// Generated from the parts' uses of dsDocBody0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsDocBody0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsDocBody0 : global::System.Data.DataSet {
        
        private crmd_doc_bodyDataTable tablecrmd_doc_body;
        
        public dsDocBody0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_doc_bodyDataTable crmd_doc_body {
            get {
                return this.tablecrmd_doc_body;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsDocBody0 cln = ((dsDocBody0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmd_doc_body = ((crmd_doc_bodyDataTable)(base.Tables["crmd_doc_body"]));
            if ((this.tablecrmd_doc_body != null)) {
                this.tablecrmd_doc_body.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsDocBody0";
            this.EnforceConstraints = true;
            this.tablecrmd_doc_body = new crmd_doc_bodyDataTable();
            base.Tables.Add(this.tablecrmd_doc_body);
        }
        
        public delegate void crmd_doc_bodyRowChangeEventHandler(object sender, crmd_doc_bodyRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_doc_bodyDataTable : global::System.Data.TypedTableBase<crmd_doc_bodyRow> {
            
            private global::System.Data.DataColumn columncrc_ori;
            
            private global::System.Data.DataColumn columncrc_zip;
            
            private global::System.Data.DataColumn columndata_bin;
            
            private global::System.Data.DataColumn columnid_doc;
            
            private global::System.Data.DataColumn columntaille_ori;
            
            private global::System.Data.DataColumn columntaille_zip;
            
            public crmd_doc_bodyDataTable() {
                this.TableName = "crmd_doc_body";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn crc_oriColumn {
                get {
                    return this.columncrc_ori;
                }
            }
            
            public global::System.Data.DataColumn crc_zipColumn {
                get {
                    return this.columncrc_zip;
                }
            }
            
            public global::System.Data.DataColumn data_binColumn {
                get {
                    return this.columndata_bin;
                }
            }
            
            public global::System.Data.DataColumn id_docColumn {
                get {
                    return this.columnid_doc;
                }
            }
            
            public global::System.Data.DataColumn taille_oriColumn {
                get {
                    return this.columntaille_ori;
                }
            }
            
            public global::System.Data.DataColumn taille_zipColumn {
                get {
                    return this.columntaille_zip;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmd_doc_bodyRow this[int index] {
                get {
                    return ((crmd_doc_bodyRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_doc_bodyRow(crmd_doc_bodyRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_doc_bodyRow Newcrmd_doc_bodyRow() {
                return ((crmd_doc_bodyRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_doc_bodyDataTable cln = ((crmd_doc_bodyDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_doc_bodyDataTable();
            }
            
            internal void InitVars() {
                this.columncrc_ori = base.Columns["crc_ori"];
                this.columncrc_zip = base.Columns["crc_zip"];
                this.columndata_bin = base.Columns["data_bin"];
                this.columnid_doc = base.Columns["id_doc"];
                this.columntaille_ori = base.Columns["taille_ori"];
                this.columntaille_zip = base.Columns["taille_zip"];
            }
            
            private void InitClass() {
                this.columncrc_ori = new global::System.Data.DataColumn("crc_ori", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncrc_ori);
                this.columncrc_zip = new global::System.Data.DataColumn("crc_zip", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncrc_zip);
                this.columndata_bin = new global::System.Data.DataColumn("data_bin", typeof(byte[]), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndata_bin);
                this.columnid_doc = new global::System.Data.DataColumn("id_doc", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_doc);
                this.columntaille_ori = new global::System.Data.DataColumn("taille_ori", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columntaille_ori);
                this.columntaille_zip = new global::System.Data.DataColumn("taille_zip", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columntaille_zip);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_doc_bodyRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmd_doc_bodyRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_doc_bodyRow : global::System.Data.DataRow {
            
            private crmd_doc_bodyDataTable tablecrmd_doc_body;
            
            internal crmd_doc_bodyRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_doc_body = ((crmd_doc_bodyDataTable)(this.Table));
            }
            
            public string crc_ori {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_doc_body.crc_oriColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'crc_ori\' in table \'crmd_doc_body\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_doc_body.crc_oriColumn] = value;
                }
            }
            
            public string crc_zip {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_doc_body.crc_zipColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'crc_zip\' in table \'crmd_doc_body\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_doc_body.crc_zipColumn] = value;
                }
            }
            
            public byte[] data_bin {
                get {
                    try {
                        return ((byte[])(this[this.tablecrmd_doc_body.data_binColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'data_bin\' in table \'crmd_doc_body\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_doc_body.data_binColumn] = value;
                }
            }
            
            public int id_doc {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_doc_body.id_docColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_doc\' in table \'crmd_doc_body\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_doc_body.id_docColumn] = value;
                }
            }
            
            public string taille_ori {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_doc_body.taille_oriColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'taille_ori\' in table \'crmd_doc_body\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_doc_body.taille_oriColumn] = value;
                }
            }
            
            public string taille_zip {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_doc_body.taille_zipColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'taille_zip\' in table \'crmd_doc_body\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_doc_body.taille_zipColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_doc_bodyRowChangeEvent : global::System.EventArgs {
            
            private crmd_doc_bodyRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_doc_bodyRowChangeEvent(crmd_doc_bodyRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_doc_bodyRow Row {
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
