#pragma warning disable 1591
// Generated from the parts' uses of dsSession0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsSession0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsSession0 : global::System.Data.DataSet {
        
        private crmx_sessionDataTable tablecrmx_session;
        
        public dsSession0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmx_sessionDataTable crmx_session {
            get {
                return this.tablecrmx_session;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsSession0 cln = ((dsSession0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmx_session = ((crmx_sessionDataTable)(base.Tables["crmx_session"]));
            if ((this.tablecrmx_session != null)) {
                this.tablecrmx_session.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsSession0";
            this.EnforceConstraints = true;
            this.tablecrmx_session = new crmx_sessionDataTable();
            base.Tables.Add(this.tablecrmx_session);
        }
        
        public delegate void crmx_sessionRowChangeEventHandler(object sender, crmx_sessionRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmx_sessionDataTable : global::System.Data.TypedTableBase<crmx_sessionRow> {
            
            private global::System.Data.DataColumn columndate_debut;
            
            private global::System.Data.DataColumn columndate_fin;
            
            private global::System.Data.DataColumn columnduree;
            
            private global::System.Data.DataColumn columnid_base;
            
            private global::System.Data.DataColumn columnid_session;
            
            private global::System.Data.DataColumn columnid_user;
            
            private global::System.Data.DataColumn columnmessage;
            
            private global::System.Data.DataColumn columnmessage_erreur;
            
            private global::System.Data.DataColumn columnnb_erreurs;
            
            private global::System.Data.DataColumn columnnb_modifs_in;
            
            private global::System.Data.DataColumn columnnb_modifs_out;
            
            private global::System.Data.DataColumn columnsession_terminee;
            
            private global::System.Data.DataColumn columntype_session;
            
            private global::System.Data.DataColumn columnuser_windows;
            
            public crmx_sessionDataTable() {
                this.TableName = "crmx_session";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn date_debutColumn {
                get {
                    return this.columndate_debut;
                }
            }
            
            public global::System.Data.DataColumn date_finColumn {
                get {
                    return this.columndate_fin;
                }
            }
            
            public global::System.Data.DataColumn dureeColumn {
                get {
                    return this.columnduree;
                }
            }
            
            public global::System.Data.DataColumn id_baseColumn {
                get {
                    return this.columnid_base;
                }
            }
            
            public global::System.Data.DataColumn id_sessionColumn {
                get {
                    return this.columnid_session;
                }
            }
            
            public global::System.Data.DataColumn id_userColumn {
                get {
                    return this.columnid_user;
                }
            }
            
            public global::System.Data.DataColumn messageColumn {
                get {
                    return this.columnmessage;
                }
            }
            
            public global::System.Data.DataColumn message_erreurColumn {
                get {
                    return this.columnmessage_erreur;
                }
            }
            
            public global::System.Data.DataColumn nb_erreursColumn {
                get {
                    return this.columnnb_erreurs;
                }
            }
            
            public global::System.Data.DataColumn nb_modifs_inColumn {
                get {
                    return this.columnnb_modifs_in;
                }
            }
            
            public global::System.Data.DataColumn nb_modifs_outColumn {
                get {
                    return this.columnnb_modifs_out;
                }
            }
            
            public global::System.Data.DataColumn session_termineeColumn {
                get {
                    return this.columnsession_terminee;
                }
            }
            
            public global::System.Data.DataColumn type_sessionColumn {
                get {
                    return this.columntype_session;
                }
            }
            
            public global::System.Data.DataColumn user_windowsColumn {
                get {
                    return this.columnuser_windows;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmx_sessionRow this[int index] {
                get {
                    return ((crmx_sessionRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmx_sessionRow(crmx_sessionRow row) {
                this.Rows.Add(row);
            }
            
            public crmx_sessionRow Newcrmx_sessionRow() {
                return ((crmx_sessionRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmx_sessionDataTable cln = ((crmx_sessionDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmx_sessionDataTable();
            }
            
            internal void InitVars() {
                this.columndate_debut = base.Columns["date_debut"];
                this.columndate_fin = base.Columns["date_fin"];
                this.columnduree = base.Columns["duree"];
                this.columnid_base = base.Columns["id_base"];
                this.columnid_session = base.Columns["id_session"];
                this.columnid_user = base.Columns["id_user"];
                this.columnmessage = base.Columns["message"];
                this.columnmessage_erreur = base.Columns["message_erreur"];
                this.columnnb_erreurs = base.Columns["nb_erreurs"];
                this.columnnb_modifs_in = base.Columns["nb_modifs_in"];
                this.columnnb_modifs_out = base.Columns["nb_modifs_out"];
                this.columnsession_terminee = base.Columns["session_terminee"];
                this.columntype_session = base.Columns["type_session"];
                this.columnuser_windows = base.Columns["user_windows"];
            }
            
            private void InitClass() {
                this.columndate_debut = new global::System.Data.DataColumn("date_debut", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_debut);
                this.columndate_fin = new global::System.Data.DataColumn("date_fin", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_fin);
                this.columnduree = new global::System.Data.DataColumn("duree", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnduree);
                this.columnid_base = new global::System.Data.DataColumn("id_base", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_base);
                this.columnid_session = new global::System.Data.DataColumn("id_session", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_session);
                this.columnid_user = new global::System.Data.DataColumn("id_user", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user);
                this.columnmessage = new global::System.Data.DataColumn("message", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmessage);
                this.columnmessage_erreur = new global::System.Data.DataColumn("message_erreur", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmessage_erreur);
                this.columnnb_erreurs = new global::System.Data.DataColumn("nb_erreurs", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnb_erreurs);
                this.columnnb_modifs_in = new global::System.Data.DataColumn("nb_modifs_in", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnb_modifs_in);
                this.columnnb_modifs_out = new global::System.Data.DataColumn("nb_modifs_out", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnb_modifs_out);
                this.columnsession_terminee = new global::System.Data.DataColumn("session_terminee", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsession_terminee);
                this.columntype_session = new global::System.Data.DataColumn("type_session", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columntype_session);
                this.columnuser_windows = new global::System.Data.DataColumn("user_windows", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnuser_windows);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmx_sessionRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmx_sessionRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmx_sessionRow : global::System.Data.DataRow {
            
            private crmx_sessionDataTable tablecrmx_session;
            
            internal crmx_sessionRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmx_session = ((crmx_sessionDataTable)(this.Table));
            }
            
            public global::System.DateTime date_debut {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmx_session.date_debutColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_debut\' in table \'crmx_session\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_session.date_debutColumn] = value;
                }
            }
            
            public global::System.DateTime date_fin {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmx_session.date_finColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_fin\' in table \'crmx_session\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_session.date_finColumn] = value;
                }
            }
            
            public int duree {
                get {
                    try {
                        return ((int)(this[this.tablecrmx_session.dureeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'duree\' in table \'crmx_session\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_session.dureeColumn] = value;
                }
            }
            
            public int id_base {
                get {
                    try {
                        return ((int)(this[this.tablecrmx_session.id_baseColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_base\' in table \'crmx_session\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_session.id_baseColumn] = value;
                }
            }
            
            public int id_session {
                get {
                    try {
                        return ((int)(this[this.tablecrmx_session.id_sessionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_session\' in table \'crmx_session\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_session.id_sessionColumn] = value;
                }
            }
            
            public short id_user {
                get {
                    try {
                        return ((short)(this[this.tablecrmx_session.id_userColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user\' in table \'crmx_session\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_session.id_userColumn] = value;
                }
            }
            
            public string message {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_session.messageColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'message\' in table \'crmx_session\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_session.messageColumn] = value;
                }
            }
            
            public string message_erreur {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_session.message_erreurColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'message_erreur\' in table \'crmx_session\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_session.message_erreurColumn] = value;
                }
            }
            
            public int nb_erreurs {
                get {
                    try {
                        return ((int)(this[this.tablecrmx_session.nb_erreursColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'nb_erreurs\' in table \'crmx_session\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_session.nb_erreursColumn] = value;
                }
            }
            
            public int nb_modifs_in {
                get {
                    try {
                        return ((int)(this[this.tablecrmx_session.nb_modifs_inColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'nb_modifs_in\' in table \'crmx_session\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_session.nb_modifs_inColumn] = value;
                }
            }
            
            public int nb_modifs_out {
                get {
                    try {
                        return ((int)(this[this.tablecrmx_session.nb_modifs_outColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'nb_modifs_out\' in table \'crmx_session\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_session.nb_modifs_outColumn] = value;
                }
            }
            
            public string session_terminee {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_session.session_termineeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'session_terminee\' in table \'crmx_session\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_session.session_termineeColumn] = value;
                }
            }
            
            public string type_session {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_session.type_sessionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'type_session\' in table \'crmx_session\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_session.type_sessionColumn] = value;
                }
            }
            
            public string user_windows {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_session.user_windowsColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'user_windows\' in table \'crmx_session\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_session.user_windowsColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmx_sessionRowChangeEvent : global::System.EventArgs {
            
            private crmx_sessionRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmx_sessionRowChangeEvent(crmx_sessionRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmx_sessionRow Row {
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
