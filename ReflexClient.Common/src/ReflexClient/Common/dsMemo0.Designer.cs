#pragma warning disable 1591
// Generated from the parts' uses of dsMemo0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsMemo0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsMemo0 : global::System.Data.DataSet {
        
        private crmd_memoDataTable tablecrmd_memo;
        
        public dsMemo0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_memoDataTable crmd_memo {
            get {
                return this.tablecrmd_memo;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsMemo0 cln = ((dsMemo0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmd_memo = ((crmd_memoDataTable)(base.Tables["crmd_memo"]));
            if ((this.tablecrmd_memo != null)) {
                this.tablecrmd_memo.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsMemo0";
            this.EnforceConstraints = true;
            this.tablecrmd_memo = new crmd_memoDataTable();
            base.Tables.Add(this.tablecrmd_memo);
        }
        
        public delegate void crmd_memoRowChangeEventHandler(object sender, crmd_memoRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_memoDataTable : global::System.Data.TypedTableBase<crmd_memoRow> {
            
            private global::System.Data.DataColumn columndate_consultation;
            
            private global::System.Data.DataColumn columnid_env;
            
            private global::System.Data.DataColumn columnannule;
            
            private global::System.Data.DataColumn columncode_couleur;
            
            private global::System.Data.DataColumn columndate_creation;
            
            private global::System.Data.DataColumn columndate_modif;
            
            private global::System.Data.DataColumn columnid_categorie_memo;
            
            private global::System.Data.DataColumn columnid_cle_table;
            
            private global::System.Data.DataColumn columnid_memo;
            
            private global::System.Data.DataColumn columnid_table;
            
            private global::System.Data.DataColumn columnid_user_creation;
            
            private global::System.Data.DataColumn columnid_user_modif;
            
            private global::System.Data.DataColumn columnmemo;
            
            private global::System.Data.DataColumn columntitre;
            
            public crmd_memoDataTable() {
                this.TableName = "crmd_memo";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn annuleColumn {
                get {
                    return this.columnannule;
                }
            }
            
            public global::System.Data.DataColumn code_couleurColumn {
                get {
                    return this.columncode_couleur;
                }
            }
            
            public global::System.Data.DataColumn date_creationColumn {
                get {
                    return this.columndate_creation;
                }
            }
            
            public global::System.Data.DataColumn date_modifColumn {
                get {
                    return this.columndate_modif;
                }
            }
            
            public global::System.Data.DataColumn id_categorie_memoColumn {
                get {
                    return this.columnid_categorie_memo;
                }
            }
            
            public global::System.Data.DataColumn id_cle_tableColumn {
                get {
                    return this.columnid_cle_table;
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
            
            public global::System.Data.DataColumn id_user_modifColumn {
                get {
                    return this.columnid_user_modif;
                }
            }
            
            public global::System.Data.DataColumn memoColumn {
                get {
                    return this.columnmemo;
                }
            }
            
            public global::System.Data.DataColumn titreColumn {
                get {
                    return this.columntitre;
                }
            }
            
            public global::System.Data.DataColumn date_consultationColumn {
                get {
                    return this.columndate_consultation;
                }
            }
            
            public global::System.Data.DataColumn id_envColumn {
                get {
                    return this.columnid_env;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmd_memoRow this[int index] {
                get {
                    return ((crmd_memoRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_memoRow(crmd_memoRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_memoRow Newcrmd_memoRow() {
                return ((crmd_memoRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_memoDataTable cln = ((crmd_memoDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_memoDataTable();
            }
            
            internal void InitVars() {
                this.columndate_consultation = base.Columns["date_consultation"];
                this.columnid_env = base.Columns["id_env"];
                this.columnannule = base.Columns["annule"];
                this.columncode_couleur = base.Columns["code_couleur"];
                this.columndate_creation = base.Columns["date_creation"];
                this.columndate_modif = base.Columns["date_modif"];
                this.columnid_categorie_memo = base.Columns["id_categorie_memo"];
                this.columnid_cle_table = base.Columns["id_cle_table"];
                this.columnid_memo = base.Columns["id_memo"];
                this.columnid_table = base.Columns["id_table"];
                this.columnid_user_creation = base.Columns["id_user_creation"];
                this.columnid_user_modif = base.Columns["id_user_modif"];
                this.columnmemo = base.Columns["memo"];
                this.columntitre = base.Columns["titre"];
            }
            
            private void InitClass() {
                this.columndate_consultation = new global::System.Data.DataColumn("date_consultation", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_consultation);
                this.columnid_env = new global::System.Data.DataColumn("id_env", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
                this.columnannule = new global::System.Data.DataColumn("annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannule);
                this.columncode_couleur = new global::System.Data.DataColumn("code_couleur", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncode_couleur);
                this.columndate_creation = new global::System.Data.DataColumn("date_creation", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_creation);
                this.columndate_modif = new global::System.Data.DataColumn("date_modif", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_modif);
                this.columnid_categorie_memo = new global::System.Data.DataColumn("id_categorie_memo", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_categorie_memo);
                this.columnid_cle_table = new global::System.Data.DataColumn("id_cle_table", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_cle_table);
                this.columnid_memo = new global::System.Data.DataColumn("id_memo", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_memo);
                this.columnid_table = new global::System.Data.DataColumn("id_table", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_table);
                this.columnid_user_creation = new global::System.Data.DataColumn("id_user_creation", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_creation);
                this.columnid_user_modif = new global::System.Data.DataColumn("id_user_modif", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_modif);
                this.columnmemo = new global::System.Data.DataColumn("memo", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmemo);
                this.columntitre = new global::System.Data.DataColumn("titre", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columntitre);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_memoRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmd_memoRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_memoRow : global::System.Data.DataRow {

            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_memo.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmd_memo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_memo.id_envColumn] = value;
                }
            }
            
            private crmd_memoDataTable tablecrmd_memo;
            
            internal crmd_memoRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_memo = ((crmd_memoDataTable)(this.Table));
            }
            
            public bool annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_memo.annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annule\' in table \'crmd_memo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_memo.annuleColumn] = value;
                }
            }
            
            public string code_couleur {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_memo.code_couleurColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'code_couleur\' in table \'crmd_memo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_memo.code_couleurColumn] = value;
                }
            }
            
            public global::System.DateTime date_creation {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_memo.date_creationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_creation\' in table \'crmd_memo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_memo.date_creationColumn] = value;
                }
            }
            
            public global::System.DateTime date_modif {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_memo.date_modifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_modif\' in table \'crmd_memo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_memo.date_modifColumn] = value;
                }
            }
            
            public int id_categorie_memo {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_memo.id_categorie_memoColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_categorie_memo\' in table \'crmd_memo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_memo.id_categorie_memoColumn] = value;
                }
            }
            
            public int id_cle_table {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_memo.id_cle_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_cle_table\' in table \'crmd_memo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_memo.id_cle_tableColumn] = value;
                }
            }
            
            public int id_memo {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_memo.id_memoColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_memo\' in table \'crmd_memo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_memo.id_memoColumn] = value;
                }
            }
            
            public short id_table {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_memo.id_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_table\' in table \'crmd_memo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_memo.id_tableColumn] = value;
                }
            }
            
            public short id_user_creation {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_memo.id_user_creationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user_creation\' in table \'crmd_memo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_memo.id_user_creationColumn] = value;
                }
            }
            
            public short id_user_modif {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_memo.id_user_modifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user_modif\' in table \'crmd_memo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_memo.id_user_modifColumn] = value;
                }
            }
            
            public string memo {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_memo.memoColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'memo\' in table \'crmd_memo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_memo.memoColumn] = value;
                }
            }
            
            public string titre {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_memo.titreColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'titre\' in table \'crmd_memo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_memo.titreColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_memoRowChangeEvent : global::System.EventArgs {
            
            private crmd_memoRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_memoRowChangeEvent(crmd_memoRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_memoRow Row {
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
