#pragma warning disable 1591
// Generated from the parts' uses of dsTache0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsTache0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsTache0 : global::System.Data.DataSet {
        
        private complementDataTable tablecomplement;
        
        private crmd_rdvDataTable tablecrmd_rdv;
        
        private crmd_tacheDataTable tablecrmd_tache;
        
        public dsTache0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public complementDataTable complement {
            get {
                return this.tablecomplement;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_rdvDataTable crmd_rdv {
            get {
                return this.tablecrmd_rdv;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_tacheDataTable crmd_tache {
            get {
                return this.tablecrmd_tache;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsTache0 cln = ((dsTache0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecomplement = ((complementDataTable)(base.Tables["complement"]));
            if ((this.tablecomplement != null)) {
                this.tablecomplement.InitVars();
            }
            this.tablecrmd_rdv = ((crmd_rdvDataTable)(base.Tables["crmd_rdv"]));
            if ((this.tablecrmd_rdv != null)) {
                this.tablecrmd_rdv.InitVars();
            }
            this.tablecrmd_tache = ((crmd_tacheDataTable)(base.Tables["crmd_tache"]));
            if ((this.tablecrmd_tache != null)) {
                this.tablecrmd_tache.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsTache0";
            this.EnforceConstraints = true;
            this.tablecomplement = new complementDataTable();
            base.Tables.Add(this.tablecomplement);
            this.tablecrmd_rdv = new crmd_rdvDataTable();
            base.Tables.Add(this.tablecrmd_rdv);
            this.tablecrmd_tache = new crmd_tacheDataTable();
            base.Tables.Add(this.tablecrmd_tache);
        }
        
        public delegate void complementRowChangeEventHandler(object sender, complementRowChangeEvent e);
        
        public delegate void crmd_rdvRowChangeEventHandler(object sender, crmd_rdvRowChangeEvent e);
        
        public delegate void crmd_tacheRowChangeEventHandler(object sender, crmd_tacheRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class complementDataTable : global::System.Data.TypedTableBase<complementRow> {
            
            private global::System.Data.DataColumn columnlib_societe;
            
            private global::System.Data.DataColumn columnobjet_opport;
            
            public complementDataTable() {
                this.TableName = "complement";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn lib_societeColumn {
                get {
                    return this.columnlib_societe;
                }
            }
            
            public global::System.Data.DataColumn objet_opportColumn {
                get {
                    return this.columnobjet_opport;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public complementRow this[int index] {
                get {
                    return ((complementRow)(this.Rows[index]));
                }
            }
            
            public void AddcomplementRow(complementRow row) {
                this.Rows.Add(row);
            }
            
            public complementRow NewcomplementRow() {
                return ((complementRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                complementDataTable cln = ((complementDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new complementDataTable();
            }
            
            internal void InitVars() {
                this.columnlib_societe = base.Columns["lib_societe"];
                this.columnobjet_opport = base.Columns["objet_opport"];
            }
            
            private void InitClass() {
                this.columnlib_societe = new global::System.Data.DataColumn("lib_societe", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_societe);
                this.columnobjet_opport = new global::System.Data.DataColumn("objet_opport", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnobjet_opport);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new complementRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(complementRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class complementRow : global::System.Data.DataRow {
            
            private complementDataTable tablecomplement;
            
            internal complementRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecomplement = ((complementDataTable)(this.Table));
            }
            
            public string lib_societe {
                get {
                    try {
                        return ((string)(this[this.tablecomplement.lib_societeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_societe\' in table \'complement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecomplement.lib_societeColumn] = value;
                }
            }
            
            public string objet_opport {
                get {
                    try {
                        return ((string)(this[this.tablecomplement.objet_opportColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'objet_opport\' in table \'complement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecomplement.objet_opportColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class complementRowChangeEvent : global::System.EventArgs {
            
            private complementRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public complementRowChangeEvent(complementRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public complementRow Row {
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
        public partial class crmd_rdvDataTable : global::System.Data.TypedTableBase<crmd_rdvRow> {
            
            private global::System.Data.DataColumn columnagenda_uid;
            
            private global::System.Data.DataColumn columnagenda_uid_orga;
            
            private global::System.Data.DataColumn columnconfirme;
            
            private global::System.Data.DataColumn columndate_debut;
            
            private global::System.Data.DataColumn columndate_fin;
            
            private global::System.Data.DataColumn columndate_prevue_occurrence;
            
            private global::System.Data.DataColumn columndescription;
            
            private global::System.Data.DataColumn columnemail_invitation;
            
            private global::System.Data.DataColumn columnid_fam_rdv;
            
            private global::System.Data.DataColumn columnid_opport;
            
            private global::System.Data.DataColumn columnid_origine_creation;
            
            private global::System.Data.DataColumn columnid_rdv;
            
            private global::System.Data.DataColumn columnid_societe;
            
            private global::System.Data.DataColumn columnid_user_agenda;
            
            private global::System.Data.DataColumn columnid_user_organisateur;
            
            private global::System.Data.DataColumn columninvitation;
            
            private global::System.Data.DataColumn columnjournee_entiere;
            
            private global::System.Data.DataColumn columnlieu;
            
            private global::System.Data.DataColumn columnoccurrence;
            
            private global::System.Data.DataColumn columnreponse;
            
            private global::System.Data.DataColumn columnsync_annule;
            
            private global::System.Data.DataColumn columnsync_date_debut;
            
            private global::System.Data.DataColumn columnsync_date_fin;
            
            private global::System.Data.DataColumn columnsync_journee_entiere;
            
            private global::System.Data.DataColumn columnsync_lieu;
            
            private global::System.Data.DataColumn columnsync_titre;
            
            private global::System.Data.DataColumn columnsync_uid_non_trouve;
            
            private global::System.Data.DataColumn columntitre;
            
            public crmd_rdvDataTable() {
                this.TableName = "crmd_rdv";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn agenda_uidColumn {
                get {
                    return this.columnagenda_uid;
                }
            }
            
            public global::System.Data.DataColumn agenda_uid_orgaColumn {
                get {
                    return this.columnagenda_uid_orga;
                }
            }
            
            public global::System.Data.DataColumn confirmeColumn {
                get {
                    return this.columnconfirme;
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
            
            public global::System.Data.DataColumn date_prevue_occurrenceColumn {
                get {
                    return this.columndate_prevue_occurrence;
                }
            }
            
            public global::System.Data.DataColumn descriptionColumn {
                get {
                    return this.columndescription;
                }
            }
            
            public global::System.Data.DataColumn email_invitationColumn {
                get {
                    return this.columnemail_invitation;
                }
            }
            
            public global::System.Data.DataColumn id_fam_rdvColumn {
                get {
                    return this.columnid_fam_rdv;
                }
            }
            
            public global::System.Data.DataColumn id_opportColumn {
                get {
                    return this.columnid_opport;
                }
            }
            
            public global::System.Data.DataColumn id_origine_creationColumn {
                get {
                    return this.columnid_origine_creation;
                }
            }
            
            public global::System.Data.DataColumn id_rdvColumn {
                get {
                    return this.columnid_rdv;
                }
            }
            
            public global::System.Data.DataColumn id_societeColumn {
                get {
                    return this.columnid_societe;
                }
            }
            
            public global::System.Data.DataColumn id_user_agendaColumn {
                get {
                    return this.columnid_user_agenda;
                }
            }
            
            public global::System.Data.DataColumn id_user_organisateurColumn {
                get {
                    return this.columnid_user_organisateur;
                }
            }
            
            public global::System.Data.DataColumn invitationColumn {
                get {
                    return this.columninvitation;
                }
            }
            
            public global::System.Data.DataColumn journee_entiereColumn {
                get {
                    return this.columnjournee_entiere;
                }
            }
            
            public global::System.Data.DataColumn lieuColumn {
                get {
                    return this.columnlieu;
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
            
            public global::System.Data.DataColumn sync_lieuColumn {
                get {
                    return this.columnsync_lieu;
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
            
            public crmd_rdvRow this[int index] {
                get {
                    return ((crmd_rdvRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_rdvRow(crmd_rdvRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_rdvRow Newcrmd_rdvRow() {
                return ((crmd_rdvRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_rdvDataTable cln = ((crmd_rdvDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_rdvDataTable();
            }
            
            internal void InitVars() {
                this.columnagenda_uid = base.Columns["agenda_uid"];
                this.columnagenda_uid_orga = base.Columns["agenda_uid_orga"];
                this.columnconfirme = base.Columns["confirme"];
                this.columndate_debut = base.Columns["date_debut"];
                this.columndate_fin = base.Columns["date_fin"];
                this.columndate_prevue_occurrence = base.Columns["date_prevue_occurrence"];
                this.columndescription = base.Columns["description"];
                this.columnemail_invitation = base.Columns["email_invitation"];
                this.columnid_fam_rdv = base.Columns["id_fam_rdv"];
                this.columnid_opport = base.Columns["id_opport"];
                this.columnid_origine_creation = base.Columns["id_origine_creation"];
                this.columnid_rdv = base.Columns["id_rdv"];
                this.columnid_societe = base.Columns["id_societe"];
                this.columnid_user_agenda = base.Columns["id_user_agenda"];
                this.columnid_user_organisateur = base.Columns["id_user_organisateur"];
                this.columninvitation = base.Columns["invitation"];
                this.columnjournee_entiere = base.Columns["journee_entiere"];
                this.columnlieu = base.Columns["lieu"];
                this.columnoccurrence = base.Columns["occurrence"];
                this.columnreponse = base.Columns["reponse"];
                this.columnsync_annule = base.Columns["sync_annule"];
                this.columnsync_date_debut = base.Columns["sync_date_debut"];
                this.columnsync_date_fin = base.Columns["sync_date_fin"];
                this.columnsync_journee_entiere = base.Columns["sync_journee_entiere"];
                this.columnsync_lieu = base.Columns["sync_lieu"];
                this.columnsync_titre = base.Columns["sync_titre"];
                this.columnsync_uid_non_trouve = base.Columns["sync_uid_non_trouve"];
                this.columntitre = base.Columns["titre"];
            }
            
            private void InitClass() {
                this.columnagenda_uid = new global::System.Data.DataColumn("agenda_uid", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnagenda_uid);
                this.columnagenda_uid_orga = new global::System.Data.DataColumn("agenda_uid_orga", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnagenda_uid_orga);
                this.columnconfirme = new global::System.Data.DataColumn("confirme", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnconfirme);
                this.columndate_debut = new global::System.Data.DataColumn("date_debut", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_debut);
                this.columndate_fin = new global::System.Data.DataColumn("date_fin", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_fin);
                this.columndate_prevue_occurrence = new global::System.Data.DataColumn("date_prevue_occurrence", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_prevue_occurrence);
                this.columndescription = new global::System.Data.DataColumn("description", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndescription);
                this.columnemail_invitation = new global::System.Data.DataColumn("email_invitation", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnemail_invitation);
                this.columnid_fam_rdv = new global::System.Data.DataColumn("id_fam_rdv", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_fam_rdv);
                this.columnid_opport = new global::System.Data.DataColumn("id_opport", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_opport);
                this.columnid_origine_creation = new global::System.Data.DataColumn("id_origine_creation", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_origine_creation);
                this.columnid_rdv = new global::System.Data.DataColumn("id_rdv", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_rdv);
                this.columnid_societe = new global::System.Data.DataColumn("id_societe", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_societe);
                this.columnid_user_agenda = new global::System.Data.DataColumn("id_user_agenda", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_agenda);
                this.columnid_user_organisateur = new global::System.Data.DataColumn("id_user_organisateur", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_organisateur);
                this.columninvitation = new global::System.Data.DataColumn("invitation", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columninvitation);
                this.columnjournee_entiere = new global::System.Data.DataColumn("journee_entiere", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnjournee_entiere);
                this.columnlieu = new global::System.Data.DataColumn("lieu", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlieu);
                this.columnoccurrence = new global::System.Data.DataColumn("occurrence", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnoccurrence);
                this.columnreponse = new global::System.Data.DataColumn("reponse", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnreponse);
                this.columnsync_annule = new global::System.Data.DataColumn("sync_annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_annule);
                this.columnsync_date_debut = new global::System.Data.DataColumn("sync_date_debut", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_date_debut);
                this.columnsync_date_fin = new global::System.Data.DataColumn("sync_date_fin", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_date_fin);
                this.columnsync_journee_entiere = new global::System.Data.DataColumn("sync_journee_entiere", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_journee_entiere);
                this.columnsync_lieu = new global::System.Data.DataColumn("sync_lieu", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_lieu);
                this.columnsync_titre = new global::System.Data.DataColumn("sync_titre", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_titre);
                this.columnsync_uid_non_trouve = new global::System.Data.DataColumn("sync_uid_non_trouve", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_uid_non_trouve);
                this.columntitre = new global::System.Data.DataColumn("titre", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columntitre);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_rdvRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmd_rdvRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_rdvRow : global::System.Data.DataRow {
            
            private crmd_rdvDataTable tablecrmd_rdv;
            
            internal crmd_rdvRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_rdv = ((crmd_rdvDataTable)(this.Table));
            }
            
            public string agenda_uid {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_rdv.agenda_uidColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'agenda_uid\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.agenda_uidColumn] = value;
                }
            }
            
            public string agenda_uid_orga {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_rdv.agenda_uid_orgaColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'agenda_uid_orga\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.agenda_uid_orgaColumn] = value;
                }
            }
            
            public bool confirme {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_rdv.confirmeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'confirme\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.confirmeColumn] = value;
                }
            }
            
            public global::System.DateTime date_debut {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_rdv.date_debutColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_debut\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.date_debutColumn] = value;
                }
            }
            
            public global::System.DateTime date_fin {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_rdv.date_finColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_fin\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.date_finColumn] = value;
                }
            }
            
            public global::System.DateTime date_prevue_occurrence {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_rdv.date_prevue_occurrenceColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_prevue_occurrence\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.date_prevue_occurrenceColumn] = value;
                }
            }
            
            public string description {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_rdv.descriptionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'description\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.descriptionColumn] = value;
                }
            }
            
            public string email_invitation {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_rdv.email_invitationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'email_invitation\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.email_invitationColumn] = value;
                }
            }
            
            public int id_fam_rdv {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_rdv.id_fam_rdvColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_fam_rdv\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.id_fam_rdvColumn] = value;
                }
            }
            
            public int id_opport {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_rdv.id_opportColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_opport\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.id_opportColumn] = value;
                }
            }
            
            public byte id_origine_creation {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_rdv.id_origine_creationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_origine_creation\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.id_origine_creationColumn] = value;
                }
            }
            
            public int id_rdv {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_rdv.id_rdvColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_rdv\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.id_rdvColumn] = value;
                }
            }
            
            public int id_societe {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_rdv.id_societeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_societe\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.id_societeColumn] = value;
                }
            }
            
            public short id_user_agenda {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_rdv.id_user_agendaColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user_agenda\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.id_user_agendaColumn] = value;
                }
            }
            
            public short id_user_organisateur {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_rdv.id_user_organisateurColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user_organisateur\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.id_user_organisateurColumn] = value;
                }
            }
            
            public bool invitation {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_rdv.invitationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'invitation\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.invitationColumn] = value;
                }
            }
            
            public bool journee_entiere {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_rdv.journee_entiereColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'journee_entiere\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.journee_entiereColumn] = value;
                }
            }
            
            public string lieu {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_rdv.lieuColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lieu\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.lieuColumn] = value;
                }
            }
            
            public bool occurrence {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_rdv.occurrenceColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'occurrence\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.occurrenceColumn] = value;
                }
            }
            
            public byte reponse {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_rdv.reponseColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'reponse\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.reponseColumn] = value;
                }
            }
            
            public bool sync_annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_rdv.sync_annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_annule\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.sync_annuleColumn] = value;
                }
            }
            
            public global::System.DateTime sync_date_debut {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_rdv.sync_date_debutColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_date_debut\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.sync_date_debutColumn] = value;
                }
            }
            
            public global::System.DateTime sync_date_fin {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_rdv.sync_date_finColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_date_fin\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.sync_date_finColumn] = value;
                }
            }
            
            public bool sync_journee_entiere {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_rdv.sync_journee_entiereColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_journee_entiere\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.sync_journee_entiereColumn] = value;
                }
            }
            
            public string sync_lieu {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_rdv.sync_lieuColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_lieu\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.sync_lieuColumn] = value;
                }
            }
            
            public string sync_titre {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_rdv.sync_titreColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_titre\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.sync_titreColumn] = value;
                }
            }
            
            public bool sync_uid_non_trouve {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_rdv.sync_uid_non_trouveColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_uid_non_trouve\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.sync_uid_non_trouveColumn] = value;
                }
            }
            
            public string titre {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_rdv.titreColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'titre\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.titreColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_rdvRowChangeEvent : global::System.EventArgs {
            
            private crmd_rdvRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_rdvRowChangeEvent(crmd_rdvRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_rdvRow Row {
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
        public partial class crmd_tacheDataTable : global::System.Data.TypedTableBase<crmd_tacheRow> {

            private global::System.Data.DataColumn columnid_env;

            public global::System.Data.DataColumn id_envColumn {
                get {
                    return this.columnid_env;
                }
            }
            
            private global::System.Data.DataColumn columnagenda_annule;
            
            private global::System.Data.DataColumn columnagenda_uid;
            
            private global::System.Data.DataColumn columnannule;
            
            private global::System.Data.DataColumn columndate_creation;
            
            private global::System.Data.DataColumn columndate_echeance;
            
            private global::System.Data.DataColumn columndate_fin_planif;
            
            private global::System.Data.DataColumn columndate_modif;
            
            private global::System.Data.DataColumn columndate_planif;
            
            private global::System.Data.DataColumn columndescription;
            
            private global::System.Data.DataColumn columnid_opport;
            
            private global::System.Data.DataColumn columnid_origine_creation;
            
            private global::System.Data.DataColumn columnid_priorite;
            
            private global::System.Data.DataColumn columnid_societe;
            
            private global::System.Data.DataColumn columnid_statut_tache;
            
            private global::System.Data.DataColumn columnid_tache;
            
            private global::System.Data.DataColumn columnid_type_tache;
            
            private global::System.Data.DataColumn columnid_user_agenda;
            
            private global::System.Data.DataColumn columnid_user_creation;
            
            private global::System.Data.DataColumn columnid_user_modif;
            
            private global::System.Data.DataColumn columnjournee_entiere;
            
            private global::System.Data.DataColumn columnnote;
            
            private global::System.Data.DataColumn columnplanifie;
            
            private global::System.Data.DataColumn columnsync_annule;
            
            private global::System.Data.DataColumn columnsync_date_debut;
            
            private global::System.Data.DataColumn columnsync_date_fin;
            
            private global::System.Data.DataColumn columnsync_journee_entiere;
            
            private global::System.Data.DataColumn columnsync_titre;
            
            private global::System.Data.DataColumn columnsync_uid_non_trouve;
            
            private global::System.Data.DataColumn columntitre;
            
            public crmd_tacheDataTable() {
                this.TableName = "crmd_tache";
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
            
            public global::System.Data.DataColumn date_creationColumn {
                get {
                    return this.columndate_creation;
                }
            }
            
            public global::System.Data.DataColumn date_echeanceColumn {
                get {
                    return this.columndate_echeance;
                }
            }
            
            public global::System.Data.DataColumn date_fin_planifColumn {
                get {
                    return this.columndate_fin_planif;
                }
            }
            
            public global::System.Data.DataColumn date_modifColumn {
                get {
                    return this.columndate_modif;
                }
            }
            
            public global::System.Data.DataColumn date_planifColumn {
                get {
                    return this.columndate_planif;
                }
            }
            
            public global::System.Data.DataColumn descriptionColumn {
                get {
                    return this.columndescription;
                }
            }
            
            public global::System.Data.DataColumn id_opportColumn {
                get {
                    return this.columnid_opport;
                }
            }
            
            public global::System.Data.DataColumn id_origine_creationColumn {
                get {
                    return this.columnid_origine_creation;
                }
            }
            
            public global::System.Data.DataColumn id_prioriteColumn {
                get {
                    return this.columnid_priorite;
                }
            }
            
            public global::System.Data.DataColumn id_societeColumn {
                get {
                    return this.columnid_societe;
                }
            }
            
            public global::System.Data.DataColumn id_statut_tacheColumn {
                get {
                    return this.columnid_statut_tache;
                }
            }
            
            public global::System.Data.DataColumn id_tacheColumn {
                get {
                    return this.columnid_tache;
                }
            }
            
            public global::System.Data.DataColumn id_type_tacheColumn {
                get {
                    return this.columnid_type_tache;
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
            
            public global::System.Data.DataColumn id_user_modifColumn {
                get {
                    return this.columnid_user_modif;
                }
            }
            
            public global::System.Data.DataColumn journee_entiereColumn {
                get {
                    return this.columnjournee_entiere;
                }
            }
            
            public global::System.Data.DataColumn noteColumn {
                get {
                    return this.columnnote;
                }
            }
            
            public global::System.Data.DataColumn planifieColumn {
                get {
                    return this.columnplanifie;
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
            
            public crmd_tacheRow this[int index] {
                get {
                    return ((crmd_tacheRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_tacheRow(crmd_tacheRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_tacheRow Newcrmd_tacheRow() {
                return ((crmd_tacheRow)(this.NewRow()));
            }
            
            public crmd_tacheRow FindByid_tache(int id_tache) {
                return ((crmd_tacheRow)(this.Rows.Find(new object[] {
                            id_tache})));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_tacheDataTable cln = ((crmd_tacheDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_tacheDataTable();
            }
            
            internal void InitVars() {
                this.columnagenda_annule = base.Columns["agenda_annule"];
                this.columnagenda_uid = base.Columns["agenda_uid"];
                this.columnannule = base.Columns["annule"];
                this.columndate_creation = base.Columns["date_creation"];
                this.columndate_echeance = base.Columns["date_echeance"];
                this.columndate_fin_planif = base.Columns["date_fin_planif"];
                this.columndate_modif = base.Columns["date_modif"];
                this.columndate_planif = base.Columns["date_planif"];
                this.columndescription = base.Columns["description"];
                this.columnid_opport = base.Columns["id_opport"];
                this.columnid_origine_creation = base.Columns["id_origine_creation"];
                this.columnid_priorite = base.Columns["id_priorite"];
                this.columnid_societe = base.Columns["id_societe"];
                this.columnid_statut_tache = base.Columns["id_statut_tache"];
                this.columnid_tache = base.Columns["id_tache"];
                this.columnid_type_tache = base.Columns["id_type_tache"];
                this.columnid_user_agenda = base.Columns["id_user_agenda"];
                this.columnid_user_creation = base.Columns["id_user_creation"];
                this.columnid_user_modif = base.Columns["id_user_modif"];
                this.columnjournee_entiere = base.Columns["journee_entiere"];
                this.columnnote = base.Columns["note"];
                this.columnplanifie = base.Columns["planifie"];
                this.columnsync_annule = base.Columns["sync_annule"];
                this.columnsync_date_debut = base.Columns["sync_date_debut"];
                this.columnsync_date_fin = base.Columns["sync_date_fin"];
                this.columnsync_journee_entiere = base.Columns["sync_journee_entiere"];
                this.columnsync_titre = base.Columns["sync_titre"];
                this.columnsync_uid_non_trouve = base.Columns["sync_uid_non_trouve"];
                this.columntitre = base.Columns["titre"];
                this.columnid_env = base.Columns["id_env"];
            }
            
            private void InitClass() {
                this.columnagenda_annule = new global::System.Data.DataColumn("agenda_annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnagenda_annule);
                this.columnagenda_uid = new global::System.Data.DataColumn("agenda_uid", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnagenda_uid);
                this.columnannule = new global::System.Data.DataColumn("annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannule);
                this.columndate_creation = new global::System.Data.DataColumn("date_creation", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_creation);
                this.columndate_echeance = new global::System.Data.DataColumn("date_echeance", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_echeance);
                this.columndate_fin_planif = new global::System.Data.DataColumn("date_fin_planif", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_fin_planif);
                this.columndate_modif = new global::System.Data.DataColumn("date_modif", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_modif);
                this.columndate_planif = new global::System.Data.DataColumn("date_planif", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_planif);
                this.columndescription = new global::System.Data.DataColumn("description", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndescription);
                this.columnid_opport = new global::System.Data.DataColumn("id_opport", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_opport);
                this.columnid_origine_creation = new global::System.Data.DataColumn("id_origine_creation", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_origine_creation);
                this.columnid_priorite = new global::System.Data.DataColumn("id_priorite", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_priorite);
                this.columnid_societe = new global::System.Data.DataColumn("id_societe", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_societe);
                this.columnid_statut_tache = new global::System.Data.DataColumn("id_statut_tache", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_statut_tache);
                this.columnid_tache = new global::System.Data.DataColumn("id_tache", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_tache);
                this.columnid_type_tache = new global::System.Data.DataColumn("id_type_tache", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_type_tache);
                this.columnid_user_agenda = new global::System.Data.DataColumn("id_user_agenda", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_agenda);
                this.columnid_user_creation = new global::System.Data.DataColumn("id_user_creation", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_creation);
                this.columnid_user_modif = new global::System.Data.DataColumn("id_user_modif", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_modif);
                this.columnjournee_entiere = new global::System.Data.DataColumn("journee_entiere", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnjournee_entiere);
                this.columnnote = new global::System.Data.DataColumn("note", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnote);
                this.columnplanifie = new global::System.Data.DataColumn("planifie", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnplanifie);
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
                this.columntitre = new global::System.Data.DataColumn("titre", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columntitre);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnid_tache}, true));
                this.columnid_tache.AllowDBNull = false;
                this.columnid_env = new global::System.Data.DataColumn("id_env", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_tacheRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmd_tacheRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_tacheRow : global::System.Data.DataRow {

            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_tache.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.id_envColumn] = value;
                }
            }
            
            private crmd_tacheDataTable tablecrmd_tache;
            
            internal crmd_tacheRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_tache = ((crmd_tacheDataTable)(this.Table));
            }
            
            public bool agenda_annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_tache.agenda_annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'agenda_annule\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.agenda_annuleColumn] = value;
                }
            }
            
            public string agenda_uid {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_tache.agenda_uidColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'agenda_uid\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.agenda_uidColumn] = value;
                }
            }
            
            public bool annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_tache.annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annule\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.annuleColumn] = value;
                }
            }
            
            public global::System.DateTime date_creation {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_tache.date_creationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_creation\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.date_creationColumn] = value;
                }
            }
            
            public global::System.DateTime date_echeance {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_tache.date_echeanceColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_echeance\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.date_echeanceColumn] = value;
                }
            }
            
            public global::System.DateTime date_fin_planif {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_tache.date_fin_planifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_fin_planif\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.date_fin_planifColumn] = value;
                }
            }
            
            public global::System.DateTime date_modif {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_tache.date_modifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_modif\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.date_modifColumn] = value;
                }
            }
            
            public global::System.DateTime date_planif {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_tache.date_planifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_planif\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.date_planifColumn] = value;
                }
            }
            
            public string description {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_tache.descriptionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'description\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.descriptionColumn] = value;
                }
            }
            
            public int id_opport {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_tache.id_opportColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_opport\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.id_opportColumn] = value;
                }
            }
            
            public byte id_origine_creation {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_tache.id_origine_creationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_origine_creation\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.id_origine_creationColumn] = value;
                }
            }
            
            public int id_priorite {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_tache.id_prioriteColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_priorite\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.id_prioriteColumn] = value;
                }
            }
            
            public int id_societe {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_tache.id_societeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_societe\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.id_societeColumn] = value;
                }
            }
            
            public int id_statut_tache {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_tache.id_statut_tacheColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_statut_tache\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.id_statut_tacheColumn] = value;
                }
            }
            
            public int id_tache {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_tache.id_tacheColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_tache\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.id_tacheColumn] = value;
                }
            }
            
            public int id_type_tache {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_tache.id_type_tacheColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_type_tache\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.id_type_tacheColumn] = value;
                }
            }
            
            public short id_user_agenda {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_tache.id_user_agendaColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user_agenda\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.id_user_agendaColumn] = value;
                }
            }
            
            public short id_user_creation {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_tache.id_user_creationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user_creation\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.id_user_creationColumn] = value;
                }
            }
            
            public short id_user_modif {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_tache.id_user_modifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user_modif\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.id_user_modifColumn] = value;
                }
            }
            
            public bool journee_entiere {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_tache.journee_entiereColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'journee_entiere\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.journee_entiereColumn] = value;
                }
            }
            
            public string note {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_tache.noteColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'note\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.noteColumn] = value;
                }
            }
            
            public bool planifie {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_tache.planifieColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'planifie\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.planifieColumn] = value;
                }
            }
            
            public bool sync_annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_tache.sync_annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_annule\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.sync_annuleColumn] = value;
                }
            }
            
            public global::System.DateTime sync_date_debut {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_tache.sync_date_debutColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_date_debut\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.sync_date_debutColumn] = value;
                }
            }
            
            public global::System.DateTime sync_date_fin {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_tache.sync_date_finColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_date_fin\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.sync_date_finColumn] = value;
                }
            }
            
            public bool sync_journee_entiere {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_tache.sync_journee_entiereColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_journee_entiere\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.sync_journee_entiereColumn] = value;
                }
            }
            
            public string sync_titre {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_tache.sync_titreColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_titre\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.sync_titreColumn] = value;
                }
            }
            
            public bool sync_uid_non_trouve {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_tache.sync_uid_non_trouveColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_uid_non_trouve\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.sync_uid_non_trouveColumn] = value;
                }
            }
            
            public string titre {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_tache.titreColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'titre\' in table \'crmd_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_tache.titreColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_tacheRowChangeEvent : global::System.EventArgs {
            
            private crmd_tacheRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_tacheRowChangeEvent(crmd_tacheRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_tacheRow Row {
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
