#pragma warning disable 1591
// Generated from the parts' uses of dsGroupeUser2.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsGroupeUser2")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsGroupeUser2 : global::System.Data.DataSet {
        
        private groupes_et_usersDataTable tablegroupes_et_users;
        
        private groupe_detailDataTable tablegroupe_detail;
        
        public dsGroupeUser2() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public groupes_et_usersDataTable groupes_et_users {
            get {
                return this.tablegroupes_et_users;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public groupe_detailDataTable groupe_detail {
            get {
                return this.tablegroupe_detail;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsGroupeUser2 cln = ((dsGroupeUser2)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablegroupes_et_users = ((groupes_et_usersDataTable)(base.Tables["groupes_et_users"]));
            if ((this.tablegroupes_et_users != null)) {
                this.tablegroupes_et_users.InitVars();
            }
            this.tablegroupe_detail = ((groupe_detailDataTable)(base.Tables["groupe_detail"]));
        }
        
        private void InitClass() {
            this.DataSetName = "dsGroupeUser2";
            this.EnforceConstraints = true;
            this.tablegroupes_et_users = new groupes_et_usersDataTable();
            base.Tables.Add(this.tablegroupes_et_users);
            this.tablegroupe_detail = new groupe_detailDataTable();
            base.Tables.Add(this.tablegroupe_detail);
        }
        
        /// <summary>
        ///Represents the strongly named DataTable class (its columns come from the query that fills it).
        ///</summary>
        public partial class groupe_detailDataTable : global::System.Data.DataTable {
            
            public groupe_detailDataTable() {
                this.TableName = "groupe_detail";
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new groupe_detailDataTable();
            }
        }
        
        public delegate void groupes_et_usersRowChangeEventHandler(object sender, groupes_et_usersRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class groupes_et_usersDataTable : global::System.Data.TypedTableBase<groupes_et_usersRow> {
            
            private global::System.Data.DataColumn columnid_enreg;
            
            private global::System.Data.DataColumn columnid_table;
            
            private global::System.Data.DataColumn columnlibelle;
            
            private global::System.Data.DataColumn columnselected;
            
            private global::System.Data.DataColumn columnselected_origin;
            
            private global::System.Data.DataColumn columnactif;
            
            public groupes_et_usersDataTable() {
                this.TableName = "groupes_et_users";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_enregColumn {
                get {
                    return this.columnid_enreg;
                }
            }
            
            public global::System.Data.DataColumn id_tableColumn {
                get {
                    return this.columnid_table;
                }
            }
            
            public global::System.Data.DataColumn libelleColumn {
                get {
                    return this.columnlibelle;
                }
            }
            
            public global::System.Data.DataColumn selectedColumn {
                get {
                    return this.columnselected;
                }
            }
            
            public global::System.Data.DataColumn selected_originColumn {
                get {
                    return this.columnselected_origin;
                }
            }
            
            public global::System.Data.DataColumn actifColumn {
                get {
                    return this.columnactif;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public groupes_et_usersRow this[int index] {
                get {
                    return ((groupes_et_usersRow)(this.Rows[index]));
                }
            }
            
            public void Addgroupes_et_usersRow(groupes_et_usersRow row) {
                this.Rows.Add(row);
            }
            
            public groupes_et_usersRow Newgroupes_et_usersRow() {
                return ((groupes_et_usersRow)(this.NewRow()));
            }
            
            public void Removegroupes_et_usersRow(groupes_et_usersRow row) {
                this.Rows.Remove(row);
            }
            
            public groupes_et_usersRow FindByid_enregid_table(int id_enreg, int id_table) {
                return ((groupes_et_usersRow)(this.Rows.Find(new object[] {
                            id_enreg,
                            id_table})));
            }
            
            public override global::System.Data.DataTable Clone() {
                groupes_et_usersDataTable cln = ((groupes_et_usersDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new groupes_et_usersDataTable();
            }
            
            internal void InitVars() {
                this.columnid_enreg = base.Columns["id_enreg"];
                this.columnid_table = base.Columns["id_table"];
                this.columnlibelle = base.Columns["libelle"];
                this.columnselected = base.Columns["selected"];
                this.columnselected_origin = base.Columns["selected_origin"];
                this.columnactif = base.Columns["actif"];
            }
            
            private void InitClass() {
                this.columnid_enreg = new global::System.Data.DataColumn("id_enreg", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_enreg);
                this.columnid_table = new global::System.Data.DataColumn("id_table", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_table);
                this.columnlibelle = new global::System.Data.DataColumn("libelle", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlibelle);
                this.columnselected = new global::System.Data.DataColumn("selected", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnselected);
                this.columnselected_origin = new global::System.Data.DataColumn("selected_origin", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnselected_origin);
                this.columnactif = new global::System.Data.DataColumn("actif", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnactif);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnid_enreg,
                                this.columnid_table}, true));
                this.columnid_enreg.AllowDBNull = false;
                this.columnid_table.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new groupes_et_usersRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(groupes_et_usersRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class groupes_et_usersRow : global::System.Data.DataRow {
            
            private groupes_et_usersDataTable tablegroupes_et_users;
            
            internal groupes_et_usersRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablegroupes_et_users = ((groupes_et_usersDataTable)(this.Table));
            }
            
            public int id_enreg {
                get {
                    try {
                        return ((int)(this[this.tablegroupes_et_users.id_enregColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_enreg\' in table \'groupes_et_users\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablegroupes_et_users.id_enregColumn] = value;
                }
            }
            
            public int id_table {
                get {
                    try {
                        return ((int)(this[this.tablegroupes_et_users.id_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_table\' in table \'groupes_et_users\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablegroupes_et_users.id_tableColumn] = value;
                }
            }
            
            public string libelle {
                get {
                    try {
                        return ((string)(this[this.tablegroupes_et_users.libelleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'libelle\' in table \'groupes_et_users\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablegroupes_et_users.libelleColumn] = value;
                }
            }
            
            public bool selected {
                get {
                    try {
                        return ((bool)(this[this.tablegroupes_et_users.selectedColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'selected\' in table \'groupes_et_users\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablegroupes_et_users.selectedColumn] = value;
                }
            }
            
            public bool selected_origin {
                get {
                    try {
                        return ((bool)(this[this.tablegroupes_et_users.selected_originColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'selected_origin\' in table \'groupes_et_users\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablegroupes_et_users.selected_originColumn] = value;
                }
            }
            
            public bool actif {
                get {
                    try {
                        return ((bool)(this[this.tablegroupes_et_users.actifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'actif\' in table \'groupes_et_users\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablegroupes_et_users.actifColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class groupes_et_usersRowChangeEvent : global::System.EventArgs {
            
            private groupes_et_usersRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public groupes_et_usersRowChangeEvent(groupes_et_usersRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public groupes_et_usersRow Row {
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
