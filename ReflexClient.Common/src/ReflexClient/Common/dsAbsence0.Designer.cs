#pragma warning disable 1591
// Generated from the parts' uses of dsAbsence0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsAbsence0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsAbsence0 : global::System.Data.DataSet {
        
        private crmd_absenceDataTable tablecrmd_absence;
        
        public dsAbsence0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_absenceDataTable crmd_absence {
            get {
                return this.tablecrmd_absence;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsAbsence0 cln = ((dsAbsence0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmd_absence = ((crmd_absenceDataTable)(base.Tables["crmd_absence"]));
            if ((this.tablecrmd_absence != null)) {
                this.tablecrmd_absence.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsAbsence0";
            this.EnforceConstraints = true;
            this.tablecrmd_absence = new crmd_absenceDataTable();
            base.Tables.Add(this.tablecrmd_absence);
        }
        
        public delegate void crmd_absenceRowChangeEventHandler(object sender, crmd_absenceRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_absenceDataTable : global::System.Data.TypedTableBase<crmd_absenceRow> {
            
            private global::System.Data.DataColumn columnid_user_modif;
            
            private global::System.Data.DataColumn columndate_modif;
            
            private global::System.Data.DataColumn columndate_consultation;
            
            private global::System.Data.DataColumn columnid_env;
            
            private global::System.Data.DataColumn columndate_creation;
            
            private global::System.Data.DataColumn columnagenda_annule;
            
            private global::System.Data.DataColumn columnagenda_uid;
            
            private global::System.Data.DataColumn columnannule;
            
            private global::System.Data.DataColumn columncomplement_public;
            
            private global::System.Data.DataColumn columndate_debut;
            
            private global::System.Data.DataColumn columndate_fin;
            
            private global::System.Data.DataColumn columnid_absence;
            
            private global::System.Data.DataColumn columnid_motif_absence;
            
            private global::System.Data.DataColumn columnid_origine_creation;
            
            private global::System.Data.DataColumn columnid_user_agenda;
            
            private global::System.Data.DataColumn columnid_user_creation;
            
            private global::System.Data.DataColumn columnjournee_entiere;
            
            private global::System.Data.DataColumn columnsync_annule;
            
            private global::System.Data.DataColumn columnsync_date_debut;
            
            private global::System.Data.DataColumn columnsync_date_fin;
            
            private global::System.Data.DataColumn columnsync_journee_entiere;
            
            private global::System.Data.DataColumn columnsync_titre;
            
            private global::System.Data.DataColumn columnsync_uid_non_trouve;
            
            private global::System.Data.DataColumn columntitre_prive;
            
            public crmd_absenceDataTable() {
                this.TableName = "crmd_absence";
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
            
            public global::System.Data.DataColumn complement_publicColumn {
                get {
                    return this.columncomplement_public;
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
            
            public global::System.Data.DataColumn id_absenceColumn {
                get {
                    return this.columnid_absence;
                }
            }
            
            public global::System.Data.DataColumn id_motif_absenceColumn {
                get {
                    return this.columnid_motif_absence;
                }
            }
            
            public global::System.Data.DataColumn id_origine_creationColumn {
                get {
                    return this.columnid_origine_creation;
                }
            }
            
            public global::System.Data.DataColumn id_user_agendaColumn {
                get {
                    return this.columnid_user_agenda;
                }
            }
            
            public global::System.Data.DataColumn id_user_creationColumn {
                get {
                    return this.columnid_user_creation;
                }
            }
            
            public global::System.Data.DataColumn journee_entiereColumn {
                get {
                    return this.columnjournee_entiere;
                }
            }
            
            public global::System.Data.DataColumn sync_annuleColumn {
                get {
                    return this.columnsync_annule;
                }
            }
            
            public global::System.Data.DataColumn sync_date_debutColumn {
                get {
                    return this.columnsync_date_debut;
                }
            }
            
            public global::System.Data.DataColumn sync_date_finColumn {
                get {
                    return this.columnsync_date_fin;
                }
            }
            
            public global::System.Data.DataColumn sync_journee_entiereColumn {
                get {
                    return this.columnsync_journee_entiere;
                }
            }
            
            public global::System.Data.DataColumn sync_titreColumn {
                get {
                    return this.columnsync_titre;
                }
            }
            
            public global::System.Data.DataColumn sync_uid_non_trouveColumn {
                get {
                    return this.columnsync_uid_non_trouve;
                }
            }
            
            public global::System.Data.DataColumn titre_priveColumn {
                get {
                    return this.columntitre_prive;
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
            
            public global::System.Data.DataColumn date_creationColumn {
                get {
                    return this.columndate_creation;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmd_absenceRow this[int index] {
                get {
                    return ((crmd_absenceRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_absenceRow(crmd_absenceRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_absenceRow Newcrmd_absenceRow() {
                return ((crmd_absenceRow)(this.NewRow()));
            }
            
            public crmd_absenceRow FindByid_absence(int id_absence) {
                return ((crmd_absenceRow)(this.Rows.Find(new object[] {
                            id_absence})));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_absenceDataTable cln = ((crmd_absenceDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_absenceDataTable();
            }
            
            internal void InitVars() {
                this.columnid_user_modif = base.Columns["id_user_modif"];
                this.columndate_modif = base.Columns["date_modif"];
                this.columndate_consultation = base.Columns["date_consultation"];
                this.columnid_env = base.Columns["id_env"];
                this.columndate_creation = base.Columns["date_creation"];
                this.columnagenda_annule = base.Columns["agenda_annule"];
                this.columnagenda_uid = base.Columns["agenda_uid"];
                this.columnannule = base.Columns["annule"];
                this.columncomplement_public = base.Columns["complement_public"];
                this.columndate_debut = base.Columns["date_debut"];
                this.columndate_fin = base.Columns["date_fin"];
                this.columnid_absence = base.Columns["id_absence"];
                this.columnid_motif_absence = base.Columns["id_motif_absence"];
                this.columnid_origine_creation = base.Columns["id_origine_creation"];
                this.columnid_user_agenda = base.Columns["id_user_agenda"];
                this.columnid_user_creation = base.Columns["id_user_creation"];
                this.columnjournee_entiere = base.Columns["journee_entiere"];
                this.columnsync_annule = base.Columns["sync_annule"];
                this.columnsync_date_debut = base.Columns["sync_date_debut"];
                this.columnsync_date_fin = base.Columns["sync_date_fin"];
                this.columnsync_journee_entiere = base.Columns["sync_journee_entiere"];
                this.columnsync_titre = base.Columns["sync_titre"];
                this.columnsync_uid_non_trouve = base.Columns["sync_uid_non_trouve"];
                this.columntitre_prive = base.Columns["titre_prive"];
            }
            
            private void InitClass() {
                this.columnid_user_modif = new global::System.Data.DataColumn("id_user_modif", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_modif);
                this.columndate_modif = new global::System.Data.DataColumn("date_modif", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_modif);
                this.columndate_consultation = new global::System.Data.DataColumn("date_consultation", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_consultation);
                this.columnid_env = new global::System.Data.DataColumn("id_env", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
                this.columndate_creation = new global::System.Data.DataColumn("date_creation", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_creation);
                this.columnagenda_annule = new global::System.Data.DataColumn("agenda_annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnagenda_annule);
                this.columnagenda_uid = new global::System.Data.DataColumn("agenda_uid", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnagenda_uid);
                this.columnannule = new global::System.Data.DataColumn("annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannule);
                this.columncomplement_public = new global::System.Data.DataColumn("complement_public", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncomplement_public);
                this.columndate_debut = new global::System.Data.DataColumn("date_debut", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_debut);
                this.columndate_fin = new global::System.Data.DataColumn("date_fin", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_fin);
                this.columnid_absence = new global::System.Data.DataColumn("id_absence", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_absence);
                this.columnid_motif_absence = new global::System.Data.DataColumn("id_motif_absence", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_motif_absence);
                this.columnid_origine_creation = new global::System.Data.DataColumn("id_origine_creation", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_origine_creation);
                this.columnid_user_agenda = new global::System.Data.DataColumn("id_user_agenda", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_agenda);
                this.columnid_user_creation = new global::System.Data.DataColumn("id_user_creation", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_creation);
                this.columnjournee_entiere = new global::System.Data.DataColumn("journee_entiere", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnjournee_entiere);
                this.columnsync_annule = new global::System.Data.DataColumn("sync_annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_annule);
                this.columnsync_date_debut = new global::System.Data.DataColumn("sync_date_debut", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_date_debut);
                this.columnsync_date_fin = new global::System.Data.DataColumn("sync_date_fin", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_date_fin);
                this.columnsync_journee_entiere = new global::System.Data.DataColumn("sync_journee_entiere", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_journee_entiere);
                this.columnsync_titre = new global::System.Data.DataColumn("sync_titre", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_titre);
                this.columnsync_uid_non_trouve = new global::System.Data.DataColumn("sync_uid_non_trouve", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_uid_non_trouve);
                this.columntitre_prive = new global::System.Data.DataColumn("titre_prive", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columntitre_prive);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnid_absence}, true));
                this.columnid_absence.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_absenceRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmd_absenceRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_absenceRow : global::System.Data.DataRow {

            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_absence.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmd_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_absence.id_envColumn] = value;
                }
            }
            
            private crmd_absenceDataTable tablecrmd_absence;
            
            internal crmd_absenceRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_absence = ((crmd_absenceDataTable)(this.Table));
            }
            
            public bool agenda_annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_absence.agenda_annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'agenda_annule\' in table \'crmd_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_absence.agenda_annuleColumn] = value;
                }
            }
            
            public string agenda_uid {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_absence.agenda_uidColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'agenda_uid\' in table \'crmd_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_absence.agenda_uidColumn] = value;
                }
            }
            
            public bool annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_absence.annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annule\' in table \'crmd_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_absence.annuleColumn] = value;
                }
            }
            
            public string complement_public {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_absence.complement_publicColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'complement_public\' in table \'crmd_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_absence.complement_publicColumn] = value;
                }
            }
            
            public global::System.DateTime date_debut {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_absence.date_debutColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_debut\' in table \'crmd_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_absence.date_debutColumn] = value;
                }
            }
            
            public global::System.DateTime date_fin {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_absence.date_finColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_fin\' in table \'crmd_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_absence.date_finColumn] = value;
                }
            }
            
            public int id_absence {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_absence.id_absenceColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_absence\' in table \'crmd_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_absence.id_absenceColumn] = value;
                }
            }
            
            public int id_motif_absence {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_absence.id_motif_absenceColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_motif_absence\' in table \'crmd_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_absence.id_motif_absenceColumn] = value;
                }
            }
            
            public byte id_origine_creation {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_absence.id_origine_creationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_origine_creation\' in table \'crmd_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_absence.id_origine_creationColumn] = value;
                }
            }
            
            public short id_user_agenda {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_absence.id_user_agendaColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user_agenda\' in table \'crmd_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_absence.id_user_agendaColumn] = value;
                }
            }
            
            public short id_user_creation {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_absence.id_user_creationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user_creation\' in table \'crmd_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_absence.id_user_creationColumn] = value;
                }
            }
            
            public bool journee_entiere {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_absence.journee_entiereColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'journee_entiere\' in table \'crmd_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_absence.journee_entiereColumn] = value;
                }
            }
            
            public bool sync_annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_absence.sync_annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_annule\' in table \'crmd_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_absence.sync_annuleColumn] = value;
                }
            }
            
            public global::System.DateTime sync_date_debut {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_absence.sync_date_debutColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_date_debut\' in table \'crmd_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_absence.sync_date_debutColumn] = value;
                }
            }
            
            public global::System.DateTime sync_date_fin {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_absence.sync_date_finColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_date_fin\' in table \'crmd_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_absence.sync_date_finColumn] = value;
                }
            }
            
            public bool sync_journee_entiere {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_absence.sync_journee_entiereColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_journee_entiere\' in table \'crmd_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_absence.sync_journee_entiereColumn] = value;
                }
            }
            
            public string sync_titre {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_absence.sync_titreColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_titre\' in table \'crmd_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_absence.sync_titreColumn] = value;
                }
            }
            
            public bool sync_uid_non_trouve {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_absence.sync_uid_non_trouveColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_uid_non_trouve\' in table \'crmd_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_absence.sync_uid_non_trouveColumn] = value;
                }
            }
            
            public string titre_prive {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_absence.titre_priveColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'titre_prive\' in table \'crmd_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_absence.titre_priveColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_absenceRowChangeEvent : global::System.EventArgs {
            
            private crmd_absenceRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_absenceRowChangeEvent(crmd_absenceRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_absenceRow Row {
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
