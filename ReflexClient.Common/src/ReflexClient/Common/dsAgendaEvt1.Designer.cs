#pragma warning disable 1591
// Generated from the parts' uses of dsAgendaEvt1.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsAgendaEvt1")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsAgendaEvt1 : global::System.Data.DataSet {
        
        private dtEvenementDataTable tabledtEvenement;
        
        public dsAgendaEvt1() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public dtEvenementDataTable dtEvenement {
            get {
                return this.tabledtEvenement;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsAgendaEvt1 cln = ((dsAgendaEvt1)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tabledtEvenement = ((dtEvenementDataTable)(base.Tables["dtEvenement"]));
            if ((this.tabledtEvenement != null)) {
                this.tabledtEvenement.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsAgendaEvt1";
            this.EnforceConstraints = true;
            this.tabledtEvenement = new dtEvenementDataTable();
            base.Tables.Add(this.tabledtEvenement);
        }
        
        public delegate void dtEvenementRowChangeEventHandler(object sender, dtEvenementRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class dtEvenementDataTable : global::System.Data.TypedTableBase<dtEvenementRow> {
            
            private global::System.Data.DataColumn columndate_debut;
            
            private global::System.Data.DataColumn columnid_enreg;
            
            private global::System.Data.DataColumn columnid_event;
            
            private global::System.Data.DataColumn columnid_table;
            
            private global::System.Data.DataColumn columnid_user_agenda;
            
            private global::System.Data.DataColumn columninvitation;
            
            private global::System.Data.DataColumn columnnouveau;
            
            private global::System.Data.DataColumn columnoccurrence;
            
            private global::System.Data.DataColumn columnreponse;
            
            private global::System.Data.DataColumn columnreponse_max;
            
            private global::System.Data.DataColumn columntitre;
            
            private global::System.Data.DataColumn columnconfirme;
            
            private global::System.Data.DataColumn columnid_user_creation;
            
            private global::System.Data.DataColumn columntitre_prive;
            
            private global::System.Data.DataColumn columnlib_annexe;
            
            private global::System.Data.DataColumn columnjournee_entiere;
            
            private global::System.Data.DataColumn columndate_fin;
            
            public dtEvenementDataTable() {
                this.TableName = "dtEvenement";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn date_debutColumn {
                get {
                    return this.columndate_debut;
                }
            }
            
            public global::System.Data.DataColumn id_enregColumn {
                get {
                    return this.columnid_enreg;
                }
            }
            
            public global::System.Data.DataColumn id_eventColumn {
                get {
                    return this.columnid_event;
                }
            }
            
            public global::System.Data.DataColumn id_tableColumn {
                get {
                    return this.columnid_table;
                }
            }
            
            public global::System.Data.DataColumn id_user_agendaColumn {
                get {
                    return this.columnid_user_agenda;
                }
            }
            
            public global::System.Data.DataColumn invitationColumn {
                get {
                    return this.columninvitation;
                }
            }
            
            public global::System.Data.DataColumn nouveauColumn {
                get {
                    return this.columnnouveau;
                }
            }
            
            public global::System.Data.DataColumn occurrenceColumn {
                get {
                    return this.columnoccurrence;
                }
            }
            
            public global::System.Data.DataColumn reponseColumn {
                get {
                    return this.columnreponse;
                }
            }
            
            public global::System.Data.DataColumn reponse_maxColumn {
                get {
                    return this.columnreponse_max;
                }
            }
            
            public global::System.Data.DataColumn titreColumn {
                get {
                    return this.columntitre;
                }
            }
            
            public global::System.Data.DataColumn confirmeColumn {
                get {
                    return this.columnconfirme;
                }
            }
            
            public global::System.Data.DataColumn id_user_creationColumn {
                get {
                    return this.columnid_user_creation;
                }
            }
            
            public global::System.Data.DataColumn titre_priveColumn {
                get {
                    return this.columntitre_prive;
                }
            }
            
            public global::System.Data.DataColumn lib_annexeColumn {
                get {
                    return this.columnlib_annexe;
                }
            }
            
            public global::System.Data.DataColumn journee_entiereColumn {
                get {
                    return this.columnjournee_entiere;
                }
            }
            
            public global::System.Data.DataColumn date_finColumn {
                get {
                    return this.columndate_fin;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public dtEvenementRow this[int index] {
                get {
                    return ((dtEvenementRow)(this.Rows[index]));
                }
            }
            
            public void AdddtEvenementRow(dtEvenementRow row) {
                this.Rows.Add(row);
            }
            
            public dtEvenementRow NewdtEvenementRow() {
                return ((dtEvenementRow)(this.NewRow()));
            }
            
            public dtEvenementRow FindByid_event(int id_event) {
                return ((dtEvenementRow)(this.Rows.Find(new object[] {
                            id_event})));
            }
            
            public override global::System.Data.DataTable Clone() {
                dtEvenementDataTable cln = ((dtEvenementDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new dtEvenementDataTable();
            }
            
            internal void InitVars() {
                this.columndate_debut = base.Columns["date_debut"];
                this.columnid_enreg = base.Columns["id_enreg"];
                this.columnid_event = base.Columns["id_event"];
                this.columnid_table = base.Columns["id_table"];
                this.columnid_user_agenda = base.Columns["id_user_agenda"];
                this.columninvitation = base.Columns["invitation"];
                this.columnnouveau = base.Columns["nouveau"];
                this.columnoccurrence = base.Columns["occurrence"];
                this.columnreponse = base.Columns["reponse"];
                this.columnreponse_max = base.Columns["reponse_max"];
                this.columntitre = base.Columns["titre"];
                this.columnconfirme = base.Columns["confirme"];
                this.columnid_user_creation = base.Columns["id_user_creation"];
                this.columntitre_prive = base.Columns["titre_prive"];
                this.columnlib_annexe = base.Columns["lib_annexe"];
                this.columnjournee_entiere = base.Columns["journee_entiere"];
                this.columndate_fin = base.Columns["date_fin"];
            }
            
            private void InitClass() {
                this.columndate_debut = new global::System.Data.DataColumn("date_debut", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_debut);
                this.columnid_enreg = new global::System.Data.DataColumn("id_enreg", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_enreg);
                this.columnid_event = new global::System.Data.DataColumn("id_event", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_event);
                this.columnid_table = new global::System.Data.DataColumn("id_table", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_table);
                this.columnid_user_agenda = new global::System.Data.DataColumn("id_user_agenda", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_agenda);
                this.columninvitation = new global::System.Data.DataColumn("invitation", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columninvitation);
                this.columnnouveau = new global::System.Data.DataColumn("nouveau", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnouveau);
                this.columnoccurrence = new global::System.Data.DataColumn("occurrence", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnoccurrence);
                this.columnreponse = new global::System.Data.DataColumn("reponse", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnreponse);
                this.columnreponse_max = new global::System.Data.DataColumn("reponse_max", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnreponse_max);
                this.columntitre = new global::System.Data.DataColumn("titre", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columntitre);
                this.columnconfirme = new global::System.Data.DataColumn("confirme", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnconfirme);
                this.columnid_user_creation = new global::System.Data.DataColumn("id_user_creation", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_creation);
                this.columntitre_prive = new global::System.Data.DataColumn("titre_prive", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columntitre_prive);
                this.columnlib_annexe = new global::System.Data.DataColumn("lib_annexe", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_annexe);
                this.columnjournee_entiere = new global::System.Data.DataColumn("journee_entiere", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnjournee_entiere);
                this.columndate_fin = new global::System.Data.DataColumn("date_fin", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_fin);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnid_event}, true));
                this.columnid_event.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new dtEvenementRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(dtEvenementRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class dtEvenementRow : global::System.Data.DataRow {
            
            private dtEvenementDataTable tabledtEvenement;
            
            internal dtEvenementRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledtEvenement = ((dtEvenementDataTable)(this.Table));
            }
            
            public global::System.DateTime date_debut {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tabledtEvenement.date_debutColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_debut\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.date_debutColumn] = value;
                }
            }
            
            public int id_enreg {
                get {
                    try {
                        return ((int)(this[this.tabledtEvenement.id_enregColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_enreg\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.id_enregColumn] = value;
                }
            }
            
            public int id_event {
                get {
                    try {
                        return ((int)(this[this.tabledtEvenement.id_eventColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_event\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.id_eventColumn] = value;
                }
            }
            
            public short id_table {
                get {
                    try {
                        return ((short)(this[this.tabledtEvenement.id_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_table\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.id_tableColumn] = value;
                }
            }
            
            public short id_user_agenda {
                get {
                    try {
                        return ((short)(this[this.tabledtEvenement.id_user_agendaColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user_agenda\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.id_user_agendaColumn] = value;
                }
            }
            
            public bool invitation {
                get {
                    try {
                        return ((bool)(this[this.tabledtEvenement.invitationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'invitation\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.invitationColumn] = value;
                }
            }
            
            public bool nouveau {
                get {
                    try {
                        return ((bool)(this[this.tabledtEvenement.nouveauColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'nouveau\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.nouveauColumn] = value;
                }
            }
            
            public bool occurrence {
                get {
                    try {
                        return ((bool)(this[this.tabledtEvenement.occurrenceColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'occurrence\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.occurrenceColumn] = value;
                }
            }
            
            public byte reponse {
                get {
                    try {
                        return ((byte)(this[this.tabledtEvenement.reponseColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'reponse\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.reponseColumn] = value;
                }
            }
            
            public byte reponse_max {
                get {
                    try {
                        return ((byte)(this[this.tabledtEvenement.reponse_maxColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'reponse_max\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.reponse_maxColumn] = value;
                }
            }
            
            public string titre {
                get {
                    try {
                        return ((string)(this[this.tabledtEvenement.titreColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'titre\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.titreColumn] = value;
                }
            }
            
            public bool confirme {
                get {
                    try {
                        return ((bool)(this[this.tabledtEvenement.confirmeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'confirme\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.confirmeColumn] = value;
                }
            }
            
            public short id_user_creation {
                get {
                    try {
                        return ((short)(this[this.tabledtEvenement.id_user_creationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user_creation\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.id_user_creationColumn] = value;
                }
            }
            
            public string titre_prive {
                get {
                    try {
                        return ((string)(this[this.tabledtEvenement.titre_priveColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'titre_prive\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.titre_priveColumn] = value;
                }
            }
            
            public string lib_annexe {
                get {
                    try {
                        return ((string)(this[this.tabledtEvenement.lib_annexeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_annexe\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.lib_annexeColumn] = value;
                }
            }
            
            public bool journee_entiere {
                get {
                    try {
                        return ((bool)(this[this.tabledtEvenement.journee_entiereColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'journee_entiere\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.journee_entiereColumn] = value;
                }
            }
            
            public global::System.DateTime date_fin {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tabledtEvenement.date_finColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_fin\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.date_finColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class dtEvenementRowChangeEvent : global::System.EventArgs {
            
            private dtEvenementRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public dtEvenementRowChangeEvent(dtEvenementRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public dtEvenementRow Row {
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
