#pragma warning disable 1591
// Generated from the parts' uses of dsXmldoc0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsXmldoc0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsXmldoc0 : global::System.Data.DataSet {
        
        private crmd_xmldocDataTable tablecrmd_xmldoc;
        
        private crmd_xmldoc_partDataTable tablecrmd_xmldoc_part;
        
        public dsXmldoc0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_xmldocDataTable crmd_xmldoc {
            get {
                return this.tablecrmd_xmldoc;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_xmldoc_partDataTable crmd_xmldoc_part {
            get {
                return this.tablecrmd_xmldoc_part;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsXmldoc0 cln = ((dsXmldoc0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmd_xmldoc = ((crmd_xmldocDataTable)(base.Tables["crmd_xmldoc"]));
            if ((this.tablecrmd_xmldoc != null)) {
                this.tablecrmd_xmldoc.InitVars();
            }
            this.tablecrmd_xmldoc_part = ((crmd_xmldoc_partDataTable)(base.Tables["crmd_xmldoc_part"]));
            if ((this.tablecrmd_xmldoc_part != null)) {
                this.tablecrmd_xmldoc_part.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsXmldoc0";
            this.EnforceConstraints = true;
            this.tablecrmd_xmldoc = new crmd_xmldocDataTable();
            base.Tables.Add(this.tablecrmd_xmldoc);
            this.tablecrmd_xmldoc_part = new crmd_xmldoc_partDataTable();
            base.Tables.Add(this.tablecrmd_xmldoc_part);
        }
        
        public delegate void crmd_xmldocRowChangeEventHandler(object sender, crmd_xmldocRowChangeEvent e);
        
        public delegate void crmd_xmldoc_partRowChangeEventHandler(object sender, crmd_xmldoc_partRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_xmldocDataTable : global::System.Data.TypedTableBase<crmd_xmldocRow> {
            
            private global::System.Data.DataColumn columnid_user_creation;
            
            private global::System.Data.DataColumn columnid_user_modif;
            
            private global::System.Data.DataColumn columndate_modif;
            
            private global::System.Data.DataColumn columnfavori;
            
            private global::System.Data.DataColumn columndate_consultation;
            
            private global::System.Data.DataColumn columnannule;
            
            private global::System.Data.DataColumn columndate_creation;
            
            private global::System.Data.DataColumn columndate_maj_data;
            
            private global::System.Data.DataColumn columndate_visibilite;
            
            private global::System.Data.DataColumn columnid_domaine;
            
            private global::System.Data.DataColumn columnid_env;
            
            private global::System.Data.DataColumn columnid_sous_domaine;
            
            private global::System.Data.DataColumn columnid_user_prop;
            
            private global::System.Data.DataColumn columnid_xmldoc;
            
            private global::System.Data.DataColumn columnlib_xmldoc;
            
            private global::System.Data.DataColumn columnniveau_part;
            
            private global::System.Data.DataColumn columnniveau_part_enum;
            
            private global::System.Data.DataColumn columnserial;
            
            private global::System.Data.DataColumn columnserial_data;
            
            private global::System.Data.DataColumn columnversion;
            
            private global::System.Data.DataColumn columnversion_data;
            
            private global::System.Data.DataColumn columnvisibilite;
            
            public crmd_xmldocDataTable() {
                this.TableName = "crmd_xmldoc";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn annuleColumn {
                get {
                    return this.columnannule;
                }
            }
            
            public global::System.Data.DataColumn date_creationColumn {
                get {
                    return this.columndate_creation;
                }
            }
            
            public global::System.Data.DataColumn date_maj_dataColumn {
                get {
                    return this.columndate_maj_data;
                }
            }
            
            public global::System.Data.DataColumn date_visibiliteColumn {
                get {
                    return this.columndate_visibilite;
                }
            }
            
            public global::System.Data.DataColumn id_domaineColumn {
                get {
                    return this.columnid_domaine;
                }
            }
            
            public global::System.Data.DataColumn id_envColumn {
                get {
                    return this.columnid_env;
                }
            }
            
            public global::System.Data.DataColumn id_sous_domaineColumn {
                get {
                    return this.columnid_sous_domaine;
                }
            }
            
            public global::System.Data.DataColumn id_user_propColumn {
                get {
                    return this.columnid_user_prop;
                }
            }
            
            public global::System.Data.DataColumn id_xmldocColumn {
                get {
                    return this.columnid_xmldoc;
                }
            }
            
            public global::System.Data.DataColumn lib_xmldocColumn {
                get {
                    return this.columnlib_xmldoc;
                }
            }
            
            public global::System.Data.DataColumn niveau_partColumn {
                get {
                    return this.columnniveau_part;
                }
            }
            
            public global::System.Data.DataColumn niveau_part_enumColumn {
                get {
                    return this.columnniveau_part_enum;
                }
            }
            
            public global::System.Data.DataColumn serialColumn {
                get {
                    return this.columnserial;
                }
            }
            
            public global::System.Data.DataColumn serial_dataColumn {
                get {
                    return this.columnserial_data;
                }
            }
            
            public global::System.Data.DataColumn versionColumn {
                get {
                    return this.columnversion;
                }
            }
            
            public global::System.Data.DataColumn version_dataColumn {
                get {
                    return this.columnversion_data;
                }
            }
            
            public global::System.Data.DataColumn visibiliteColumn {
                get {
                    return this.columnvisibilite;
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
            
            public global::System.Data.DataColumn date_modifColumn {
                get {
                    return this.columndate_modif;
                }
            }
            
            public global::System.Data.DataColumn favoriColumn {
                get {
                    return this.columnfavori;
                }
            }
            
            public global::System.Data.DataColumn date_consultationColumn {
                get {
                    return this.columndate_consultation;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmd_xmldocRow this[int index] {
                get {
                    return ((crmd_xmldocRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_xmldocRow(crmd_xmldocRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_xmldocRow Newcrmd_xmldocRow() {
                return ((crmd_xmldocRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_xmldocDataTable cln = ((crmd_xmldocDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_xmldocDataTable();
            }
            
            internal void InitVars() {
                this.columnid_user_creation = base.Columns["id_user_creation"];
                this.columnid_user_modif = base.Columns["id_user_modif"];
                this.columndate_modif = base.Columns["date_modif"];
                this.columnfavori = base.Columns["favori"];
                this.columndate_consultation = base.Columns["date_consultation"];
                this.columnannule = base.Columns["annule"];
                this.columndate_creation = base.Columns["date_creation"];
                this.columndate_maj_data = base.Columns["date_maj_data"];
                this.columndate_visibilite = base.Columns["date_visibilite"];
                this.columnid_domaine = base.Columns["id_domaine"];
                this.columnid_env = base.Columns["id_env"];
                this.columnid_sous_domaine = base.Columns["id_sous_domaine"];
                this.columnid_user_prop = base.Columns["id_user_prop"];
                this.columnid_xmldoc = base.Columns["id_xmldoc"];
                this.columnlib_xmldoc = base.Columns["lib_xmldoc"];
                this.columnniveau_part = base.Columns["niveau_part"];
                this.columnniveau_part_enum = base.Columns["niveau_part_enum"];
                this.columnserial = base.Columns["serial"];
                this.columnserial_data = base.Columns["serial_data"];
                this.columnversion = base.Columns["version"];
                this.columnversion_data = base.Columns["version_data"];
                this.columnvisibilite = base.Columns["visibilite"];
            }
            
            private void InitClass() {
                this.columnid_user_creation = new global::System.Data.DataColumn("id_user_creation", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_creation);
                this.columnid_user_modif = new global::System.Data.DataColumn("id_user_modif", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_modif);
                this.columndate_modif = new global::System.Data.DataColumn("date_modif", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_modif);
                this.columnfavori = new global::System.Data.DataColumn("favori", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnfavori);
                this.columndate_consultation = new global::System.Data.DataColumn("date_consultation", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_consultation);
                this.columnannule = new global::System.Data.DataColumn("annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannule);
                this.columndate_creation = new global::System.Data.DataColumn("date_creation", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_creation);
                this.columndate_maj_data = new global::System.Data.DataColumn("date_maj_data", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_maj_data);
                this.columndate_visibilite = new global::System.Data.DataColumn("date_visibilite", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_visibilite);
                this.columnid_domaine = new global::System.Data.DataColumn("id_domaine", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_domaine);
                this.columnid_env = new global::System.Data.DataColumn("id_env", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
                this.columnid_sous_domaine = new global::System.Data.DataColumn("id_sous_domaine", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_sous_domaine);
                this.columnid_user_prop = new global::System.Data.DataColumn("id_user_prop", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_prop);
                this.columnid_xmldoc = new global::System.Data.DataColumn("id_xmldoc", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_xmldoc);
                this.columnlib_xmldoc = new global::System.Data.DataColumn("lib_xmldoc", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_xmldoc);
                this.columnniveau_part = new global::System.Data.DataColumn("niveau_part", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnniveau_part);
                this.columnniveau_part_enum = new global::System.Data.DataColumn("niveau_part_enum", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnniveau_part_enum);
                this.columnserial = new global::System.Data.DataColumn("serial", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnserial);
                this.columnserial_data = new global::System.Data.DataColumn("serial_data", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnserial_data);
                this.columnversion = new global::System.Data.DataColumn("version", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnversion);
                this.columnversion_data = new global::System.Data.DataColumn("version_data", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnversion_data);
                this.columnvisibilite = new global::System.Data.DataColumn("visibilite", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnvisibilite);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_xmldocRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmd_xmldocRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_xmldocRow : global::System.Data.DataRow {
            
            private crmd_xmldocDataTable tablecrmd_xmldoc;
            
            internal crmd_xmldocRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_xmldoc = ((crmd_xmldocDataTable)(this.Table));
            }
            
            public bool annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_xmldoc.annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annule\' in table \'crmd_xmldoc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_xmldoc.annuleColumn] = value;
                }
            }
            
            public global::System.DateTime date_creation {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_xmldoc.date_creationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_creation\' in table \'crmd_xmldoc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_xmldoc.date_creationColumn] = value;
                }
            }
            
            public global::System.DateTime date_maj_data {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_xmldoc.date_maj_dataColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_maj_data\' in table \'crmd_xmldoc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_xmldoc.date_maj_dataColumn] = value;
                }
            }
            
            public global::System.DateTime date_visibilite {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_xmldoc.date_visibiliteColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_visibilite\' in table \'crmd_xmldoc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_xmldoc.date_visibiliteColumn] = value;
                }
            }
            
            public int id_domaine {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_xmldoc.id_domaineColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_domaine\' in table \'crmd_xmldoc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_xmldoc.id_domaineColumn] = value;
                }
            }
            
            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_xmldoc.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmd_xmldoc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_xmldoc.id_envColumn] = value;
                }
            }
            
            public int id_sous_domaine {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_xmldoc.id_sous_domaineColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_sous_domaine\' in table \'crmd_xmldoc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_xmldoc.id_sous_domaineColumn] = value;
                }
            }
            
            public short id_user_prop {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_xmldoc.id_user_propColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user_prop\' in table \'crmd_xmldoc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_xmldoc.id_user_propColumn] = value;
                }
            }
            
            public int id_xmldoc {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_xmldoc.id_xmldocColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_xmldoc\' in table \'crmd_xmldoc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_xmldoc.id_xmldocColumn] = value;
                }
            }
            
            public string lib_xmldoc {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_xmldoc.lib_xmldocColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_xmldoc\' in table \'crmd_xmldoc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_xmldoc.lib_xmldocColumn] = value;
                }
            }
            
            public int niveau_part {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_xmldoc.niveau_partColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'niveau_part\' in table \'crmd_xmldoc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_xmldoc.niveau_partColumn] = value;
                }
            }
            
            public int niveau_part_enum {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_xmldoc.niveau_part_enumColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'niveau_part_enum\' in table \'crmd_xmldoc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_xmldoc.niveau_part_enumColumn] = value;
                }
            }
            
            public string serial {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_xmldoc.serialColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'serial\' in table \'crmd_xmldoc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_xmldoc.serialColumn] = value;
                }
            }
            
            public string serial_data {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_xmldoc.serial_dataColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'serial_data\' in table \'crmd_xmldoc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_xmldoc.serial_dataColumn] = value;
                }
            }
            
            public int version {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_xmldoc.versionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'version\' in table \'crmd_xmldoc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_xmldoc.versionColumn] = value;
                }
            }
            
            public int version_data {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_xmldoc.version_dataColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'version_data\' in table \'crmd_xmldoc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_xmldoc.version_dataColumn] = value;
                }
            }
            
            public string visibilite {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_xmldoc.visibiliteColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'visibilite\' in table \'crmd_xmldoc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_xmldoc.visibiliteColumn] = value;
                }
            }
            
            public void Setdate_maj_dataNull() {
                this[this.tablecrmd_xmldoc.date_maj_dataColumn] = global::System.Convert.DBNull;
            }
            
            public void Setserial_dataNull() {
                this[this.tablecrmd_xmldoc.serial_dataColumn] = global::System.Convert.DBNull;
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_xmldocRowChangeEvent : global::System.EventArgs {
            
            private crmd_xmldocRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_xmldocRowChangeEvent(crmd_xmldocRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_xmldocRow Row {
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
        public partial class crmd_xmldoc_partDataTable : global::System.Data.TypedTableBase<crmd_xmldoc_partRow> {
            
            private global::System.Data.DataColumn columnniveau_part;
            
            private global::System.Data.DataColumn columnannule;
            
            private global::System.Data.DataColumn columnid_enreg;
            
            private global::System.Data.DataColumn columnid_env;
            
            private global::System.Data.DataColumn columnid_table;
            
            private global::System.Data.DataColumn columnid_xmldoc;
            
            private global::System.Data.DataColumn columnid_xmldoc_part;
            
            public crmd_xmldoc_partDataTable() {
                this.TableName = "crmd_xmldoc_part";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn annuleColumn {
                get {
                    return this.columnannule;
                }
            }
            
            public global::System.Data.DataColumn id_enregColumn {
                get {
                    return this.columnid_enreg;
                }
            }
            
            public global::System.Data.DataColumn id_envColumn {
                get {
                    return this.columnid_env;
                }
            }
            
            public global::System.Data.DataColumn id_tableColumn {
                get {
                    return this.columnid_table;
                }
            }
            
            public global::System.Data.DataColumn id_xmldocColumn {
                get {
                    return this.columnid_xmldoc;
                }
            }
            
            public global::System.Data.DataColumn id_xmldoc_partColumn {
                get {
                    return this.columnid_xmldoc_part;
                }
            }
            
            public global::System.Data.DataColumn niveau_partColumn {
                get {
                    return this.columnniveau_part;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmd_xmldoc_partRow this[int index] {
                get {
                    return ((crmd_xmldoc_partRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_xmldoc_partRow(crmd_xmldoc_partRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_xmldoc_partRow Newcrmd_xmldoc_partRow() {
                return ((crmd_xmldoc_partRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_xmldoc_partDataTable cln = ((crmd_xmldoc_partDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_xmldoc_partDataTable();
            }
            
            internal void InitVars() {
                this.columnniveau_part = base.Columns["niveau_part"];
                this.columnannule = base.Columns["annule"];
                this.columnid_enreg = base.Columns["id_enreg"];
                this.columnid_env = base.Columns["id_env"];
                this.columnid_table = base.Columns["id_table"];
                this.columnid_xmldoc = base.Columns["id_xmldoc"];
                this.columnid_xmldoc_part = base.Columns["id_xmldoc_part"];
            }
            
            private void InitClass() {
                this.columnniveau_part = new global::System.Data.DataColumn("niveau_part", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnniveau_part);
                this.columnannule = new global::System.Data.DataColumn("annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannule);
                this.columnid_enreg = new global::System.Data.DataColumn("id_enreg", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_enreg);
                this.columnid_env = new global::System.Data.DataColumn("id_env", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
                this.columnid_table = new global::System.Data.DataColumn("id_table", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_table);
                this.columnid_xmldoc = new global::System.Data.DataColumn("id_xmldoc", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_xmldoc);
                this.columnid_xmldoc_part = new global::System.Data.DataColumn("id_xmldoc_part", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_xmldoc_part);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_xmldoc_partRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmd_xmldoc_partRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_xmldoc_partRow : global::System.Data.DataRow {
            
            private crmd_xmldoc_partDataTable tablecrmd_xmldoc_part;
            
            internal crmd_xmldoc_partRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_xmldoc_part = ((crmd_xmldoc_partDataTable)(this.Table));
            }
            
            public bool annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_xmldoc_part.annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annule\' in table \'crmd_xmldoc_part\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_xmldoc_part.annuleColumn] = value;
                }
            }
            
            public int id_enreg {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_xmldoc_part.id_enregColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_enreg\' in table \'crmd_xmldoc_part\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_xmldoc_part.id_enregColumn] = value;
                }
            }
            
            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_xmldoc_part.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmd_xmldoc_part\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_xmldoc_part.id_envColumn] = value;
                }
            }
            
            public short id_table {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_xmldoc_part.id_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_table\' in table \'crmd_xmldoc_part\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_xmldoc_part.id_tableColumn] = value;
                }
            }
            
            public int id_xmldoc {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_xmldoc_part.id_xmldocColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_xmldoc\' in table \'crmd_xmldoc_part\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_xmldoc_part.id_xmldocColumn] = value;
                }
            }
            
            public int id_xmldoc_part {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_xmldoc_part.id_xmldoc_partColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_xmldoc_part\' in table \'crmd_xmldoc_part\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_xmldoc_part.id_xmldoc_partColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_xmldoc_partRowChangeEvent : global::System.EventArgs {
            
            private crmd_xmldoc_partRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_xmldoc_partRowChangeEvent(crmd_xmldoc_partRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_xmldoc_partRow Row {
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
