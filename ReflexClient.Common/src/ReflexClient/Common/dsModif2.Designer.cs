#pragma warning disable 1591
// Generated from the parts' uses of dsModif2.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsModif2")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsModif2 : global::System.Data.DataSet {
        
        private crms_modif_dDataTable tablecrms_modif_d;
        
        private crms_modif_eDataTable tablecrms_modif_e;
        
        public dsModif2() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crms_modif_dDataTable crms_modif_d {
            get {
                return this.tablecrms_modif_d;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crms_modif_eDataTable crms_modif_e {
            get {
                return this.tablecrms_modif_e;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsModif2 cln = ((dsModif2)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrms_modif_d = ((crms_modif_dDataTable)(base.Tables["crms_modif_d"]));
            if ((this.tablecrms_modif_d != null)) {
                this.tablecrms_modif_d.InitVars();
            }
            this.tablecrms_modif_e = ((crms_modif_eDataTable)(base.Tables["crms_modif_e"]));
            if ((this.tablecrms_modif_e != null)) {
                this.tablecrms_modif_e.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsModif2";
            this.EnforceConstraints = true;
            this.tablecrms_modif_d = new crms_modif_dDataTable();
            base.Tables.Add(this.tablecrms_modif_d);
            this.tablecrms_modif_e = new crms_modif_eDataTable();
            base.Tables.Add(this.tablecrms_modif_e);
        }
        
        public delegate void crms_modif_dRowChangeEventHandler(object sender, crms_modif_dRowChangeEvent e);
        
        public delegate void crms_modif_eRowChangeEventHandler(object sender, crms_modif_eRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crms_modif_dDataTable : global::System.Data.TypedTableBase<crms_modif_dRow> {

            private global::System.Data.DataColumn columnid_table;

            public global::System.Data.DataColumn id_tableColumn {
                get {
                    return this.columnid_table;
                }
            }

            private global::System.Data.DataColumn columnid_colonne;

            public global::System.Data.DataColumn id_colonneColumn {
                get {
                    return this.columnid_colonne;
                }
            }
            
            private global::System.Data.DataColumn columnlib_colonne;
            
            private global::System.Data.DataColumn columnval_avant;
            
            private global::System.Data.DataColumn columnval_datetime;
            
            private global::System.Data.DataColumn columnval_entiere;
            
            private global::System.Data.DataColumn columnval_text;
            
            public crms_modif_dDataTable() {
                this.TableName = "crms_modif_d";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn lib_colonneColumn {
                get {
                    return this.columnlib_colonne;
                }
            }
            
            public global::System.Data.DataColumn val_avantColumn {
                get {
                    return this.columnval_avant;
                }
            }
            
            public global::System.Data.DataColumn val_datetimeColumn {
                get {
                    return this.columnval_datetime;
                }
            }
            
            public global::System.Data.DataColumn val_entiereColumn {
                get {
                    return this.columnval_entiere;
                }
            }
            
            public global::System.Data.DataColumn val_textColumn {
                get {
                    return this.columnval_text;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crms_modif_dRow this[int index] {
                get {
                    return ((crms_modif_dRow)(this.Rows[index]));
                }
            }
            
            public void Addcrms_modif_dRow(crms_modif_dRow row) {
                this.Rows.Add(row);
            }
            
            public crms_modif_dRow Newcrms_modif_dRow() {
                return ((crms_modif_dRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crms_modif_dDataTable cln = ((crms_modif_dDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crms_modif_dDataTable();
            }
            
            internal void InitVars() {
                this.columnlib_colonne = base.Columns["lib_colonne"];
                this.columnval_avant = base.Columns["val_avant"];
                this.columnval_datetime = base.Columns["val_datetime"];
                this.columnval_entiere = base.Columns["val_entiere"];
                this.columnval_text = base.Columns["val_text"];
                this.columnid_table = base.Columns["id_table"];
                this.columnid_colonne = base.Columns["id_colonne"];
            }
            
            private void InitClass() {
                this.columnlib_colonne = new global::System.Data.DataColumn("lib_colonne", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_colonne);
                this.columnval_avant = new global::System.Data.DataColumn("val_avant", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnval_avant);
                this.columnval_datetime = new global::System.Data.DataColumn("val_datetime", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnval_datetime);
                this.columnval_entiere = new global::System.Data.DataColumn("val_entiere", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnval_entiere);
                this.columnval_text = new global::System.Data.DataColumn("val_text", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnval_text);
                this.columnid_table = new global::System.Data.DataColumn("id_table", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_table);
                this.columnid_colonne = new global::System.Data.DataColumn("id_colonne", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_colonne);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crms_modif_dRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crms_modif_dRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crms_modif_dRow : global::System.Data.DataRow {

            public short id_table {
                get {
                    try {
                        return ((short)(this[this.tablecrms_modif_d.id_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_table\' in table \'crms_modif_d\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_modif_d.id_tableColumn] = value;
                }
            }

            public int id_colonne {
                get {
                    try {
                        return ((int)(this[this.tablecrms_modif_d.id_colonneColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_colonne\' in table \'crms_modif_d\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_modif_d.id_colonneColumn] = value;
                }
            }
            
            private crms_modif_dDataTable tablecrms_modif_d;
            
            internal crms_modif_dRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrms_modif_d = ((crms_modif_dDataTable)(this.Table));
            }
            
            public string lib_colonne {
                get {
                    try {
                        return ((string)(this[this.tablecrms_modif_d.lib_colonneColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_colonne\' in table \'crms_modif_d\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_modif_d.lib_colonneColumn] = value;
                }
            }
            
            public string val_avant {
                get {
                    try {
                        return ((string)(this[this.tablecrms_modif_d.val_avantColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_avant\' in table \'crms_modif_d\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_modif_d.val_avantColumn] = value;
                }
            }
            
            public global::System.DateTime val_datetime {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrms_modif_d.val_datetimeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_datetime\' in table \'crms_modif_d\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_modif_d.val_datetimeColumn] = value;
                }
            }
            
            public string val_entiere {
                get {
                    try {
                        return ((string)(this[this.tablecrms_modif_d.val_entiereColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_entiere\' in table \'crms_modif_d\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_modif_d.val_entiereColumn] = value;
                }
            }
            
            public string val_text {
                get {
                    try {
                        return ((string)(this[this.tablecrms_modif_d.val_textColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_text\' in table \'crms_modif_d\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_modif_d.val_textColumn] = value;
                }
            }
            
            public bool Isval_datetimeNull() {
                return this.IsNull(this.tablecrms_modif_d.val_datetimeColumn);
            }
            
            public bool Isval_entiereNull() {
                return this.IsNull(this.tablecrms_modif_d.val_entiereColumn);
            }
            
            public bool Isval_textNull() {
                return this.IsNull(this.tablecrms_modif_d.val_textColumn);
            }
            
            public void Setval_avantNull() {
                this[this.tablecrms_modif_d.val_avantColumn] = global::System.Convert.DBNull;
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crms_modif_dRowChangeEvent : global::System.EventArgs {
            
            private crms_modif_dRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crms_modif_dRowChangeEvent(crms_modif_dRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crms_modif_dRow Row {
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
        public partial class crms_modif_eDataTable : global::System.Data.TypedTableBase<crms_modif_eRow> {

            private global::System.Data.DataColumn columnid_table;

            public global::System.Data.DataColumn id_tableColumn {
                get {
                    return this.columnid_table;
                }
            }
            
            private global::System.Data.DataColumn columnlib_table;
            
            public crms_modif_eDataTable() {
                this.TableName = "crms_modif_e";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn lib_tableColumn {
                get {
                    return this.columnlib_table;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crms_modif_eRow this[int index] {
                get {
                    return ((crms_modif_eRow)(this.Rows[index]));
                }
            }
            
            public void Addcrms_modif_eRow(crms_modif_eRow row) {
                this.Rows.Add(row);
            }
            
            public crms_modif_eRow Newcrms_modif_eRow() {
                return ((crms_modif_eRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crms_modif_eDataTable cln = ((crms_modif_eDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crms_modif_eDataTable();
            }
            
            internal void InitVars() {
                this.columnlib_table = base.Columns["lib_table"];
                this.columnid_table = base.Columns["id_table"];
            }
            
            private void InitClass() {
                this.columnlib_table = new global::System.Data.DataColumn("lib_table", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_table);
                this.columnid_table = new global::System.Data.DataColumn("id_table", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_table);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crms_modif_eRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crms_modif_eRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crms_modif_eRow : global::System.Data.DataRow {

            public short id_table {
                get {
                    try {
                        return ((short)(this[this.tablecrms_modif_e.id_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_table\' in table \'crms_modif_e\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_modif_e.id_tableColumn] = value;
                }
            }
            
            private crms_modif_eDataTable tablecrms_modif_e;
            
            internal crms_modif_eRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrms_modif_e = ((crms_modif_eDataTable)(this.Table));
            }
            
            public string lib_table {
                get {
                    try {
                        return ((string)(this[this.tablecrms_modif_e.lib_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_table\' in table \'crms_modif_e\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_modif_e.lib_tableColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crms_modif_eRowChangeEvent : global::System.EventArgs {
            
            private crms_modif_eRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crms_modif_eRowChangeEvent(crms_modif_eRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crms_modif_eRow Row {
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
