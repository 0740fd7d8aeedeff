#pragma warning disable 1591
// Generated from the parts' uses of dsGroupe0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsGroupe0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsGroupe0 : global::System.Data.DataSet {
        
        private crmd_groupeDataTable tablecrmd_groupe;
        
        public dsGroupe0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_groupeDataTable crmd_groupe {
            get {
                return this.tablecrmd_groupe;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsGroupe0 cln = ((dsGroupe0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmd_groupe = ((crmd_groupeDataTable)(base.Tables["crmd_groupe"]));
            if ((this.tablecrmd_groupe != null)) {
                this.tablecrmd_groupe.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsGroupe0";
            this.EnforceConstraints = true;
            this.tablecrmd_groupe = new crmd_groupeDataTable();
            base.Tables.Add(this.tablecrmd_groupe);
        }
        
        public delegate void crmd_groupeRowChangeEventHandler(object sender, crmd_groupeRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_groupeDataTable : global::System.Data.TypedTableBase<crmd_groupeRow> {
            
            private global::System.Data.DataColumn columnsite_web;
            
            private global::System.Data.DataColumn columnnb_sites;
            
            private global::System.Data.DataColumn columnnb_salaries;
            
            private global::System.Data.DataColumn columnid_nationalite;
            
            private global::System.Data.DataColumn columnid_user_creation;
            
            private global::System.Data.DataColumn columnid_user_modif;
            
            private global::System.Data.DataColumn columndate_creation;
            
            private global::System.Data.DataColumn columndate_modif;
            
            private global::System.Data.DataColumn columndate_consultation;
            
            private global::System.Data.DataColumn columnid_env;
            
            private global::System.Data.DataColumn columnannule;
            
            private global::System.Data.DataColumn columnfavori;
            
            private global::System.Data.DataColumn columnid_groupe;
            
            private global::System.Data.DataColumn columnlib_groupe;
            
            private global::System.Data.DataColumn columnsoundex;
            
            public crmd_groupeDataTable() {
                this.TableName = "crmd_groupe";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn annuleColumn {
                get {
                    return this.columnannule;
                }
            }
            
            public global::System.Data.DataColumn favoriColumn {
                get {
                    return this.columnfavori;
                }
            }
            
            public global::System.Data.DataColumn id_groupeColumn {
                get {
                    return this.columnid_groupe;
                }
            }
            
            public global::System.Data.DataColumn lib_groupeColumn {
                get {
                    return this.columnlib_groupe;
                }
            }
            
            public global::System.Data.DataColumn soundexColumn {
                get {
                    return this.columnsoundex;
                }
            }
            
            public global::System.Data.DataColumn site_webColumn {
                get {
                    return this.columnsite_web;
                }
            }
            
            public global::System.Data.DataColumn nb_sitesColumn {
                get {
                    return this.columnnb_sites;
                }
            }
            
            public global::System.Data.DataColumn nb_salariesColumn {
                get {
                    return this.columnnb_salaries;
                }
            }
            
            public global::System.Data.DataColumn id_nationaliteColumn {
                get {
                    return this.columnid_nationalite;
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
            
            public crmd_groupeRow this[int index] {
                get {
                    return ((crmd_groupeRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_groupeRow(crmd_groupeRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_groupeRow Newcrmd_groupeRow() {
                return ((crmd_groupeRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_groupeDataTable cln = ((crmd_groupeDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_groupeDataTable();
            }
            
            internal void InitVars() {
                this.columnsite_web = base.Columns["site_web"];
                this.columnnb_sites = base.Columns["nb_sites"];
                this.columnnb_salaries = base.Columns["nb_salaries"];
                this.columnid_nationalite = base.Columns["id_nationalite"];
                this.columnid_user_creation = base.Columns["id_user_creation"];
                this.columnid_user_modif = base.Columns["id_user_modif"];
                this.columndate_creation = base.Columns["date_creation"];
                this.columndate_modif = base.Columns["date_modif"];
                this.columndate_consultation = base.Columns["date_consultation"];
                this.columnid_env = base.Columns["id_env"];
                this.columnannule = base.Columns["annule"];
                this.columnfavori = base.Columns["favori"];
                this.columnid_groupe = base.Columns["id_groupe"];
                this.columnlib_groupe = base.Columns["lib_groupe"];
                this.columnsoundex = base.Columns["soundex"];
            }
            
            private void InitClass() {
                this.columnsite_web = new global::System.Data.DataColumn("site_web", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsite_web);
                this.columnnb_sites = new global::System.Data.DataColumn("nb_sites", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnb_sites);
                this.columnnb_salaries = new global::System.Data.DataColumn("nb_salaries", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnb_salaries);
                this.columnid_nationalite = new global::System.Data.DataColumn("id_nationalite", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_nationalite);
                this.columnid_user_creation = new global::System.Data.DataColumn("id_user_creation", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_creation);
                this.columnid_user_modif = new global::System.Data.DataColumn("id_user_modif", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_modif);
                this.columndate_creation = new global::System.Data.DataColumn("date_creation", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_creation);
                this.columndate_modif = new global::System.Data.DataColumn("date_modif", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_modif);
                this.columndate_consultation = new global::System.Data.DataColumn("date_consultation", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_consultation);
                this.columnid_env = new global::System.Data.DataColumn("id_env", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
                this.columnannule = new global::System.Data.DataColumn("annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannule);
                this.columnfavori = new global::System.Data.DataColumn("favori", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnfavori);
                this.columnid_groupe = new global::System.Data.DataColumn("id_groupe", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_groupe);
                this.columnlib_groupe = new global::System.Data.DataColumn("lib_groupe", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_groupe);
                this.columnsoundex = new global::System.Data.DataColumn("soundex", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsoundex);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_groupeRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmd_groupeRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_groupeRow : global::System.Data.DataRow {

            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_groupe.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmd_groupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_groupe.id_envColumn] = value;
                }
            }
            
            private crmd_groupeDataTable tablecrmd_groupe;
            
            internal crmd_groupeRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_groupe = ((crmd_groupeDataTable)(this.Table));
            }
            
            public bool annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_groupe.annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annule\' in table \'crmd_groupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_groupe.annuleColumn] = value;
                }
            }
            
            public bool favori {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_groupe.favoriColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'favori\' in table \'crmd_groupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_groupe.favoriColumn] = value;
                }
            }
            
            public int id_groupe {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_groupe.id_groupeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_groupe\' in table \'crmd_groupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_groupe.id_groupeColumn] = value;
                }
            }
            
            public string lib_groupe {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_groupe.lib_groupeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_groupe\' in table \'crmd_groupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_groupe.lib_groupeColumn] = value;
                }
            }
            
            public string soundex {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_groupe.soundexColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'soundex\' in table \'crmd_groupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_groupe.soundexColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_groupeRowChangeEvent : global::System.EventArgs {
            
            private crmd_groupeRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_groupeRowChangeEvent(crmd_groupeRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_groupeRow Row {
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
