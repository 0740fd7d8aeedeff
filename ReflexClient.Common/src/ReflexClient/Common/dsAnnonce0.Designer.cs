#pragma warning disable 1591
// Generated from the parts' uses of dsAnnonce0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsAnnonce0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsAnnonce0 : global::System.Data.DataSet {
        
        private crmd_annonceDataTable tablecrmd_annonce;
        
        public dsAnnonce0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_annonceDataTable crmd_annonce {
            get {
                return this.tablecrmd_annonce;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsAnnonce0 cln = ((dsAnnonce0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmd_annonce = ((crmd_annonceDataTable)(base.Tables["crmd_annonce"]));
            if ((this.tablecrmd_annonce != null)) {
                this.tablecrmd_annonce.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsAnnonce0";
            this.EnforceConstraints = true;
            this.tablecrmd_annonce = new crmd_annonceDataTable();
            base.Tables.Add(this.tablecrmd_annonce);
        }
        
        public delegate void crmd_annonceRowChangeEventHandler(object sender, crmd_annonceRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_annonceDataTable : global::System.Data.TypedTableBase<crmd_annonceRow> {

            private global::System.Data.DataColumn columnid_env;

            public global::System.Data.DataColumn id_envColumn {
                get {
                    return this.columnid_env;
                }
            }

            private global::System.Data.DataColumn columnid_user_creation;

            public global::System.Data.DataColumn id_user_creationColumn {
                get {
                    return this.columnid_user_creation;
                }
            }
            
            private global::System.Data.DataColumn columnagenda_annule;
            
            private global::System.Data.DataColumn columnagenda_uid;
            
            private global::System.Data.DataColumn columnannule;
            
            private global::System.Data.DataColumn columndate_debut;
            
            private global::System.Data.DataColumn columndate_fin;
            
            private global::System.Data.DataColumn columndescription;
            
            private global::System.Data.DataColumn columnid_annonce;
            
            private global::System.Data.DataColumn columnid_groupe_user;
            
            private global::System.Data.DataColumn columnplanifie;
            
            private global::System.Data.DataColumn columnsync_uid_non_trouve;
            
            private global::System.Data.DataColumn columntitre;
            
            public crmd_annonceDataTable() {
                this.TableName = "crmd_annonce";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn agenda_annuleColumn {
                get {
                    return this.columnagenda_annule;
                }
            }
            
            public global::System.Data.DataColumn agenda_uidColumn {
                get {
                    return this.columnagenda_uid;
                }
            }
            
            public global::System.Data.DataColumn annuleColumn {
                get {
                    return this.columnannule;
                }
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
            
            public global::System.Data.DataColumn descriptionColumn {
                get {
                    return this.columndescription;
                }
            }
            
            public global::System.Data.DataColumn id_annonceColumn {
                get {
                    return this.columnid_annonce;
                }
            }
            
            public global::System.Data.DataColumn id_groupe_userColumn {
                get {
                    return this.columnid_groupe_user;
                }
            }
            
            public global::System.Data.DataColumn planifieColumn {
                get {
                    return this.columnplanifie;
                }
            }
            
            public global::System.Data.DataColumn sync_uid_non_trouveColumn {
                get {
                    return this.columnsync_uid_non_trouve;
                }
            }
            
            public global::System.Data.DataColumn titreColumn {
                get {
                    return this.columntitre;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmd_annonceRow this[int index] {
                get {
                    return ((crmd_annonceRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_annonceRow(crmd_annonceRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_annonceRow Newcrmd_annonceRow() {
                return ((crmd_annonceRow)(this.NewRow()));
            }
            
            public crmd_annonceRow FindByid_annonce(int id_annonce) {
                return ((crmd_annonceRow)(this.Rows.Find(new object[] {
                            id_annonce})));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_annonceDataTable cln = ((crmd_annonceDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_annonceDataTable();
            }
            
            internal void InitVars() {
                this.columnagenda_annule = base.Columns["agenda_annule"];
                this.columnagenda_uid = base.Columns["agenda_uid"];
                this.columnannule = base.Columns["annule"];
                this.columndate_debut = base.Columns["date_debut"];
                this.columndate_fin = base.Columns["date_fin"];
                this.columndescription = base.Columns["description"];
                this.columnid_annonce = base.Columns["id_annonce"];
                this.columnid_groupe_user = base.Columns["id_groupe_user"];
                this.columnplanifie = base.Columns["planifie"];
                this.columnsync_uid_non_trouve = base.Columns["sync_uid_non_trouve"];
                this.columntitre = base.Columns["titre"];
                this.columnid_env = base.Columns["id_env"];
                this.columnid_user_creation = base.Columns["id_user_creation"];
            }
            
            private void InitClass() {
                this.columnagenda_annule = new global::System.Data.DataColumn("agenda_annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnagenda_annule);
                this.columnagenda_uid = new global::System.Data.DataColumn("agenda_uid", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnagenda_uid);
                this.columnannule = new global::System.Data.DataColumn("annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannule);
                this.columndate_debut = new global::System.Data.DataColumn("date_debut", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_debut);
                this.columndate_fin = new global::System.Data.DataColumn("date_fin", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_fin);
                this.columndescription = new global::System.Data.DataColumn("description", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndescription);
                this.columnid_annonce = new global::System.Data.DataColumn("id_annonce", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_annonce);
                this.columnid_groupe_user = new global::System.Data.DataColumn("id_groupe_user", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_groupe_user);
                this.columnplanifie = new global::System.Data.DataColumn("planifie", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnplanifie);
                this.columnsync_uid_non_trouve = new global::System.Data.DataColumn("sync_uid_non_trouve", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_uid_non_trouve);
                this.columntitre = new global::System.Data.DataColumn("titre", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columntitre);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnid_annonce}, true));
                this.columnid_annonce.AllowDBNull = false;
                this.columnid_env = new global::System.Data.DataColumn("id_env", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
                this.columnid_user_creation = new global::System.Data.DataColumn("id_user_creation", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_creation);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_annonceRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmd_annonceRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_annonceRow : global::System.Data.DataRow {

            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_annonce.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmd_annonce\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_annonce.id_envColumn] = value;
                }
            }

            public short id_user_creation {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_annonce.id_user_creationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user_creation\' in table \'crmd_annonce\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_annonce.id_user_creationColumn] = value;
                }
            }
            
            private crmd_annonceDataTable tablecrmd_annonce;
            
            internal crmd_annonceRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_annonce = ((crmd_annonceDataTable)(this.Table));
            }
            
            public bool agenda_annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_annonce.agenda_annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'agenda_annule\' in table \'crmd_annonce\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_annonce.agenda_annuleColumn] = value;
                }
            }
            
            public string agenda_uid {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_annonce.agenda_uidColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'agenda_uid\' in table \'crmd_annonce\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_annonce.agenda_uidColumn] = value;
                }
            }
            
            public bool annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_annonce.annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annule\' in table \'crmd_annonce\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_annonce.annuleColumn] = value;
                }
            }
            
            public global::System.DateTime date_debut {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_annonce.date_debutColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_debut\' in table \'crmd_annonce\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_annonce.date_debutColumn] = value;
                }
            }
            
            public global::System.DateTime date_fin {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_annonce.date_finColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_fin\' in table \'crmd_annonce\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_annonce.date_finColumn] = value;
                }
            }
            
            public string description {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_annonce.descriptionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'description\' in table \'crmd_annonce\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_annonce.descriptionColumn] = value;
                }
            }
            
            public int id_annonce {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_annonce.id_annonceColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_annonce\' in table \'crmd_annonce\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_annonce.id_annonceColumn] = value;
                }
            }
            
            public int id_groupe_user {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_annonce.id_groupe_userColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_groupe_user\' in table \'crmd_annonce\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_annonce.id_groupe_userColumn] = value;
                }
            }
            
            public bool planifie {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_annonce.planifieColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'planifie\' in table \'crmd_annonce\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_annonce.planifieColumn] = value;
                }
            }
            
            public bool sync_uid_non_trouve {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_annonce.sync_uid_non_trouveColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_uid_non_trouve\' in table \'crmd_annonce\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_annonce.sync_uid_non_trouveColumn] = value;
                }
            }
            
            public string titre {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_annonce.titreColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'titre\' in table \'crmd_annonce\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_annonce.titreColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_annonceRowChangeEvent : global::System.EventArgs {
            
            private crmd_annonceRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_annonceRowChangeEvent(crmd_annonceRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_annonceRow Row {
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
