/*
 * Builds a typed System.Data DataSet with three tables, dtEvenement, dtEvenement_particip and
 * dtEvtSynchronise, each with a typed table class, a typed row class and a row-change argument
 * class. The DataSet constructor creates the three tables, then links participant rows to event
 * rows on the pair (id_table, id_enreg) through a relation that adds no constraints. Tables and
 * rows keep DataColumn references in fields, so InitClass or InitVars must have run before any
 * accessor is used, and Clone calls InitVars to rebind those fields. Row properties cast the
 * stored object and turn a DBNull read into a StrongTypingException.
 */
#pragma warning disable 1591
// Generated from the parts' uses of dsAgendaEvt2.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsAgendaEvt2")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsAgendaEvt2 : global::System.Data.DataSet {
        
        /// <summary>
        /// Cached reference to the event table. InitClass sets it in the constructor, InitVars
        /// resets it after cloning, and the dtEvenement property returns it unchanged.
        /// </summary>
        private dtEvenementDataTable tabledtEvenement;
        
        /// <summary>
        /// Cached participant table, the child side of the relation added in InitClass. The same
        /// two methods keep it in step with Tables.
        /// </summary>
        private dtEvenement_participDataTable tabledtEvenement_particip;
        
        /// <summary>
        /// Cached third table. It takes part in no relation, so its rows are not linked to rows of
        /// the other two tables.
        /// </summary>
        private dtEvtSynchroniseDataTable tabledtEvtSynchronise;
        
        /// <summary>
        /// BeginInit and EndInit bracket InitClass, so the DataSet is in its initializing state
        /// while the tables and the relation are added. Once EndInit returns, all three table
        /// properties return non-null tables.
        /// </summary>
        public dsAgendaEvt2() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        /// <summary>
        /// Browsable(false) hides the property from property grids, and Content visibility makes a
        /// designer serialize the table's contents rather than a reference. The getter only returns
        /// the cached field, so it shows whatever InitClass or InitVars last stored.
        /// </summary>
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public dtEvenementDataTable dtEvenement {
            get {
                return this.tabledtEvenement;
            }
        }
        
        /// <summary>
        /// Returns the cached participant table. After a Clone this is the clone's own table,
        /// because Clone calls InitVars.
        /// </summary>
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public dtEvenement_participDataTable dtEvenement_particip {
            get {
                return this.tabledtEvenement_particip;
            }
        }
        
        /// <summary>
        /// Returns the cached dtEvtSynchronise table. It is null only if InitVars ran against a
        /// Tables collection that has no table of that name.
        /// </summary>
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public dtEvtSynchroniseDataTable dtEvtSynchronise {
            get {
                return this.tabledtEvtSynchronise;
            }
        }
        
        /// <summary>
        /// base.Clone copies the structure (tables, columns and relations) without rows, and the
        /// cast relies on the base returning an instance of this class. InitVars then re-reads the
        /// three table fields from the clone's Tables by name, so the clone's properties return the
        /// tables the clone actually holds.
        /// </summary>
        public override global::System.Data.DataSet Clone() {
            dsAgendaEvt2 cln = ((dsAgendaEvt2)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        /// <summary>
        /// Rebinds the table fields by table name. An absent name gives null from Tables[...], and
        /// the null checks then skip that table's InitVars, so no call is made on a missing table.
        /// Each table's InitVars rebinds its own column fields by column name in the same way.
        /// </summary>
        internal void InitVars() {
            this.tabledtEvenement = ((dtEvenementDataTable)(base.Tables["dtEvenement"]));
            if ((this.tabledtEvenement != null)) {
                this.tabledtEvenement.InitVars();
            }
            // The name looked up here must equal the TableName set in the participant table's
            // constructor, or the field becomes null.
            this.tabledtEvenement_particip = ((dtEvenement_participDataTable)(base.Tables["dtEvenement_particip"]));
            if ((this.tabledtEvenement_particip != null)) {
                this.tabledtEvenement_particip.InitVars();
            }
            // Same lookup for the third table. Its name comes from the dtEvtSynchroniseDataTable
            // constructor.
            this.tabledtEvtSynchronise = ((dtEvtSynchroniseDataTable)(base.Tables["dtEvtSynchronise"]));
            if ((this.tabledtEvtSynchronise != null)) {
                this.tabledtEvtSynchronise.InitVars();
            }
        }
        
        /// <summary>
        /// Called once from the constructor. The tables are created and added before the relation,
        /// because the relation takes their column objects. The relation pairs columns by position,
        /// event (id_table, id_enreg) with participant (id_table, id_enreg), so both lists must
        /// keep the same order and matching types (short, then int). The false argument means no
        /// unique constraint on events and no foreign key on participants, so duplicate event pairs
        /// and participants with no matching event are both accepted.
        /// </summary>
        private void InitClass() {
            // DataSetName is the root element name the DataSet uses when writing XML, and it
            // equals the XmlRoot attribute value on the class.
            this.DataSetName = "dsAgendaEvt2";
            // With EnforceConstraints true, any unique or foreign-key constraint present on these
            // tables is checked as rows change. InitClass adds none, and the relation below is
            // built without constraints.
            this.EnforceConstraints = true;
            // Each typed table constructor runs its own InitClass, so the column properties the
            // relation reads are already set when this line returns.
            this.tabledtEvenement = new dtEvenementDataTable();
            base.Tables.Add(this.tabledtEvenement);
            this.tabledtEvenement_particip = new dtEvenement_participDataTable();
            base.Tables.Add(this.tabledtEvenement_particip);
            // The third table is created and added like the others, but no relation refers to its
            // columns.
            this.tabledtEvtSynchronise = new dtEvtSynchroniseDataTable();
            base.Tables.Add(this.tabledtEvtSynchronise);
            // A participant belongs to the event of the same table and record.
            this.Relations.Add(new global::System.Data.DataRelation("dtEvenement_dtEvenement_particip",
                new global::System.Data.DataColumn[] { this.tabledtEvenement.id_tableColumn, this.tabledtEvenement.id_enregColumn },
                new global::System.Data.DataColumn[] { this.tabledtEvenement_particip.id_tableColumn, this.tabledtEvenement_particip.id_enregColumn }, false));
        }
        
        /// <summary>
        /// Handler signature for typed dtEvenement row notifications. The table's deleting and
        /// deleted handler fields hold delegates of this type.
        /// </summary>
        public delegate void dtEvenementRowChangeEventHandler(object sender, dtEvenementRowChangeEvent e);
        
        /// <summary>
        /// Handler signature that receives a participant row and its DataRowAction wrapped in
        /// dtEvenement_participRowChangeEvent.
        /// </summary>
        public delegate void dtEvenement_participRowChangeEventHandler(object sender, dtEvenement_participRowChangeEvent e);
        
        /// <summary>
        /// Handler signature that receives a dtEvtSynchronise row and its action wrapped in
        /// dtEvtSynchroniseRowChangeEvent.
        /// </summary>
        public delegate void dtEvtSynchroniseRowChangeEventHandler(object sender, dtEvtSynchroniseRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class dtEvenementDataTable : global::System.Data.TypedTableBase<dtEvenementRow> {
            
            /// <summary>
            /// InitClass assigns each column field when the table is built, and the matching public
            /// ...Column property returns it. The row class reaches every value through these
            /// fields.
            /// </summary>
            private global::System.Data.DataColumn columnValuesArray;
            
            /// <summary>
            /// id_table (short) and id_enreg (int) form the parent key of the relation to
            /// participants. Their types must stay equal to the participant columns of the same
            /// names, or the relation cannot be created.
            /// </summary>
            private global::System.Data.DataColumn columnid_table;
            
            private global::System.Data.DataColumn columnid_enreg;
            
            private global::System.Data.DataColumn columntitre;
            
            private global::System.Data.DataColumn columntitre_prive;
            
            private global::System.Data.DataColumn columnlib_annexe;
            
            private global::System.Data.DataColumn columndate_debut;
            
            private global::System.Data.DataColumn columndate_fin;
            
            private global::System.Data.DataColumn columnjournee_entiere;
            
            private global::System.Data.DataColumn columnconfirme;
            
            private global::System.Data.DataColumn columnannule;
            
            private global::System.Data.DataColumn columnagenda_annule;
            
            private global::System.Data.DataColumn columnagenda_uid;
            
            private global::System.Data.DataColumn columnagenda_uid_orga;
            
            private global::System.Data.DataColumn columnlieu;
            
            private global::System.Data.DataColumn columndescription;
            
            private global::System.Data.DataColumn columnid_user_creation;
            
            private global::System.Data.DataColumn columninvitation;
            
            private global::System.Data.DataColumn columnreponse;
            
            private global::System.Data.DataColumn columnstatut;
            
            private global::System.Data.DataColumn columnoccurrence;
            
            private global::System.Data.DataColumn columndate_prevue_occurrence;
            
            private global::System.Data.DataColumn columnid_origine_creation;
            
            private global::System.Data.DataColumn columnsync_uid_non_trouve;
            
            private global::System.Data.DataColumn columnsync_titre;
            
            private global::System.Data.DataColumn columnsync_lieu;
            
            private global::System.Data.DataColumn columnsync_date_debut;
            
            private global::System.Data.DataColumn columnsync_date_fin;
            
            private global::System.Data.DataColumn columnsync_journee_entiere;
            
            private global::System.Data.DataColumn columnsync_annule;
            
            private global::System.Data.DataColumn columndate_modif;
            
            private global::System.Data.DataColumn columnDateDebUtc;
            
            private global::System.Data.DataColumn columnDateFinUtc;
            
            private global::System.Data.DataColumn columnEstRecurrence;
            
            private global::System.Data.DataColumn columnICalUid;
            
            private global::System.Data.DataColumn columnListeParticipant;
            
            private global::System.Data.DataColumn columnTouteJournee;
            
            /// <summary>
            /// Optional typed handlers, called after the standard delete events. While a field is
            /// null, the matching override below skips it.
            /// </summary>
            private dtEvenementRowChangeEventHandler dtEvenementRowDeletingHandler;
            
            private dtEvenementRowChangeEventHandler dtEvenementRowDeletedHandler;
            
            /// <summary>
            /// TableName is set before InitClass so the table already has the name that
            /// dsAgendaEvt2.InitVars looks up. BeginInit and EndInit bracket the creation of the
            /// columns.
            /// </summary>
            public dtEvenementDataTable() {
                this.TableName = "dtEvenement";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            /// <summary>
            /// Returns the cached DataColumn. A null field here would make every row access to this
            /// column throw, because the row indexer needs a column object.
            /// </summary>
            public global::System.Data.DataColumn ValuesArrayColumn {
                get {
                    return this.columnValuesArray;
                }
            }
            
            /// <summary>
            /// dsAgendaEvt2.InitClass reads this as the first parent column of the relation.
            /// </summary>
            public global::System.Data.DataColumn id_tableColumn {
                get {
                    return this.columnid_table;
                }
            }
            
            /// <summary>
            /// Second parent column of the relation, paired with the participant table's id_enreg.
            /// </summary>
            public global::System.Data.DataColumn id_enregColumn {
                get {
                    return this.columnid_enreg;
                }
            }
            
            public global::System.Data.DataColumn titreColumn {
                get {
                    return this.columntitre;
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
            
            public global::System.Data.DataColumn journee_entiereColumn {
                get {
                    return this.columnjournee_entiere;
                }
            }
            
            public global::System.Data.DataColumn confirmeColumn {
                get {
                    return this.columnconfirme;
                }
            }
            
            public global::System.Data.DataColumn annuleColumn {
                get {
                    return this.columnannule;
                }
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
            
            public global::System.Data.DataColumn agenda_uid_orgaColumn {
                get {
                    return this.columnagenda_uid_orga;
                }
            }
            
            public global::System.Data.DataColumn lieuColumn {
                get {
                    return this.columnlieu;
                }
            }
            
            public global::System.Data.DataColumn descriptionColumn {
                get {
                    return this.columndescription;
                }
            }
            
            public global::System.Data.DataColumn id_user_creationColumn {
                get {
                    return this.columnid_user_creation;
                }
            }
            
            public global::System.Data.DataColumn invitationColumn {
                get {
                    return this.columninvitation;
                }
            }
            
            public global::System.Data.DataColumn reponseColumn {
                get {
                    return this.columnreponse;
                }
            }
            
            public global::System.Data.DataColumn statutColumn {
                get {
                    return this.columnstatut;
                }
            }
            
            public global::System.Data.DataColumn occurrenceColumn {
                get {
                    return this.columnoccurrence;
                }
            }
            
            public global::System.Data.DataColumn date_prevue_occurrenceColumn {
                get {
                    return this.columndate_prevue_occurrence;
                }
            }
            
            public global::System.Data.DataColumn id_origine_creationColumn {
                get {
                    return this.columnid_origine_creation;
                }
            }
            
            public global::System.Data.DataColumn sync_uid_non_trouveColumn {
                get {
                    return this.columnsync_uid_non_trouve;
                }
            }
            
            public global::System.Data.DataColumn sync_titreColumn {
                get {
                    return this.columnsync_titre;
                }
            }
            
            public global::System.Data.DataColumn sync_lieuColumn {
                get {
                    return this.columnsync_lieu;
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
            
            public global::System.Data.DataColumn sync_annuleColumn {
                get {
                    return this.columnsync_annule;
                }
            }
            
            public global::System.Data.DataColumn date_modifColumn {
                get {
                    return this.columndate_modif;
                }
            }
            
            public global::System.Data.DataColumn DateDebUtcColumn {
                get {
                    return this.columnDateDebUtc;
                }
            }
            
            public global::System.Data.DataColumn DateFinUtcColumn {
                get {
                    return this.columnDateFinUtc;
                }
            }
            
            public global::System.Data.DataColumn EstRecurrenceColumn {
                get {
                    return this.columnEstRecurrence;
                }
            }
            
            public global::System.Data.DataColumn ICalUidColumn {
                get {
                    return this.columnICalUid;
                }
            }
            
            public global::System.Data.DataColumn ListeParticipantColumn {
                get {
                    return this.columnListeParticipant;
                }
            }
            
            public global::System.Data.DataColumn TouteJourneeColumn {
                get {
                    return this.columnTouteJournee;
                }
            }
            
            /// <summary>
            /// Number of rows in Rows, which still includes rows marked Deleted until AcceptChanges
            /// removes them. Browsable(false) keeps it out of property grids.
            /// </summary>
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            /// <summary>
            /// Casts Rows[index]. The cast holds because NewRowFromBuilder creates every row of
            /// this table as a dtEvenementRow. An index below 0, or at or past Count, makes
            /// Rows[index] throw IndexOutOfRangeException; for example, index 2 on a two-row table
            /// throws.
            /// </summary>
            public dtEvenementRow this[int index] {
                get {
                    return ((dtEvenementRow)(this.Rows[index]));
                }
            }
            
            /// <summary>
            /// NewRow calls NewRowFromBuilder, so the result is a detached dtEvenementRow with
            /// DBNull in every column. It becomes part of the table only once it is passed to
            /// Rows.Add.
            /// </summary>
            public dtEvenementRow NewdtEvenementRow() {
                return ((dtEvenementRow)(this.NewRow()));
            }
            
            /// <summary>
            /// Adds 37 columns in a fixed order, which is the ordinal order that ItemArray and
            /// Rows.Add(object[]) use. No column sets AllowDBNull to false or a default value, and
            /// no key or unique constraint is added, so duplicate (id_table, id_enreg) pairs and
            /// rows that are entirely DBNull are accepted.
            /// </summary>
            private void InitClass() {
                // ValuesArray is a single string column. This table only stores its text and
                // returns it.
                this.columnValuesArray = new global::System.Data.DataColumn("ValuesArray", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnValuesArray);
                // short column, so values run from -32768 to 32767. Its type must equal the
                // participant id_table type for the relation to be built.
                this.columnid_table = new global::System.Data.DataColumn("id_table", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_table);
                // int column, paired with the participant id_enreg in the relation.
                this.columnid_enreg = new global::System.Data.DataColumn("id_enreg", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_enreg);
                this.columntitre = new global::System.Data.DataColumn("titre", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columntitre);
                this.columntitre_prive = new global::System.Data.DataColumn("titre_prive", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columntitre_prive);
                this.columnlib_annexe = new global::System.Data.DataColumn("lib_annexe", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_annexe);
                // date_debut and date_fin are separate DateTime columns. No constraint compares
                // them, so a row may hold an end earlier than its start.
                this.columndate_debut = new global::System.Data.DataColumn("date_debut", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_debut);
                this.columndate_fin = new global::System.Data.DataColumn("date_fin", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_fin);
                // journee_entiere is bool, while TouteJournee, added last, is a string column.
                // They are separate columns, and nothing here keeps their values in agreement.
                this.columnjournee_entiere = new global::System.Data.DataColumn("journee_entiere", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnjournee_entiere);
                this.columnconfirme = new global::System.Data.DataColumn("confirme", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnconfirme);
                this.columnannule = new global::System.Data.DataColumn("annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannule);
                this.columnagenda_annule = new global::System.Data.DataColumn("agenda_annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnagenda_annule);
                this.columnagenda_uid = new global::System.Data.DataColumn("agenda_uid", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnagenda_uid);
                this.columnagenda_uid_orga = new global::System.Data.DataColumn("agenda_uid_orga", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnagenda_uid_orga);
                this.columnlieu = new global::System.Data.DataColumn("lieu", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlieu);
                this.columndescription = new global::System.Data.DataColumn("description", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndescription);
                this.columnid_user_creation = new global::System.Data.DataColumn("id_user_creation", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_creation);
                this.columninvitation = new global::System.Data.DataColumn("invitation", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columninvitation);
                // reponse and statut are byte columns, so each holds 0 to 255.
                this.columnreponse = new global::System.Data.DataColumn("reponse", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnreponse);
                this.columnstatut = new global::System.Data.DataColumn("statut", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnstatut);
                this.columnoccurrence = new global::System.Data.DataColumn("occurrence", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnoccurrence);
                this.columndate_prevue_occurrence = new global::System.Data.DataColumn("date_prevue_occurrence", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_prevue_occurrence);
                // id_origine_creation is also a byte column, limited to 0 to 255.
                this.columnid_origine_creation = new global::System.Data.DataColumn("id_origine_creation", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_origine_creation);
                this.columnsync_uid_non_trouve = new global::System.Data.DataColumn("sync_uid_non_trouve", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_uid_non_trouve);
                // The sync_ columns repeat titre, lieu, date_debut, date_fin, journee_entiere and
                // annule with the same types, plus the bool sync_uid_non_trouve. On the row, only
                // sync_titre, sync_lieu, sync_date_debut and sync_date_fin have IsNull helpers.
                this.columnsync_titre = new global::System.Data.DataColumn("sync_titre", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_titre);
                this.columnsync_lieu = new global::System.Data.DataColumn("sync_lieu", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_lieu);
                this.columnsync_date_debut = new global::System.Data.DataColumn("sync_date_debut", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_date_debut);
                this.columnsync_date_fin = new global::System.Data.DataColumn("sync_date_fin", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_date_fin);
                this.columnsync_journee_entiere = new global::System.Data.DataColumn("sync_journee_entiere", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_journee_entiere);
                this.columnsync_annule = new global::System.Data.DataColumn("sync_annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_annule);
                this.columndate_modif = new global::System.Data.DataColumn("date_modif", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_modif);
                // DateDebUtc and DateFinUtc are plain DateTime columns. Nothing in this table
                // converts between them and date_debut or date_fin.
                this.columnDateDebUtc = new global::System.Data.DataColumn("DateDebUtc", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDateDebUtc);
                this.columnDateFinUtc = new global::System.Data.DataColumn("DateFinUtc", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDateFinUtc);
                // EstRecurrence, ICalUid, ListeParticipant and TouteJournee are all string
                // columns, so any yes/no or list content they carry is stored as text.
                this.columnEstRecurrence = new global::System.Data.DataColumn("EstRecurrence", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnEstRecurrence);
                this.columnICalUid = new global::System.Data.DataColumn("ICalUid", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnICalUid);
                this.columnListeParticipant = new global::System.Data.DataColumn("ListeParticipant", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnListeParticipant);
                this.columnTouteJournee = new global::System.Data.DataColumn("TouteJournee", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTouteJournee);
            }
            
            /// <summary>
            /// The base NewRow calls this to build each row. That is why every row in Rows is a
            /// dtEvenementRow, and why the casts in the indexer and in the delete overrides hold.
            /// </summary>
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new dtEvenementRow(builder);
            }
            
            /// <summary>
            /// Gives the base class the row type of this table, which it uses when it builds arrays
            /// of rows.
            /// </summary>
            protected override global::System.Type GetRowType() {
                return typeof(dtEvenementRow);
            }
            
            /// <summary>
            /// Runs before a row is deleted. base.OnRowDeleting raises the standard RowDeleting
            /// event first. The typed handler, if set, then receives the same row and action
            /// (Delete) wrapped in dtEvenementRowChangeEvent. The row's values can still be read at
            /// this point.
            /// </summary>
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.dtEvenementRowDeletingHandler != null)) {
                    this.dtEvenementRowDeletingHandler(this, new dtEvenementRowChangeEvent(((dtEvenementRow)(e.Row)), e.Action));
                }
            }
            
            /// <summary>
            /// Runs after the delete, again with standard RowDeleted subscribers served first. A
            /// row that had been committed is now in the Deleted state, so reading its typed
            /// properties throws DeletedRowInaccessibleException. Its values can still be read
            /// through the DataRowVersion.Original indexer.
            /// </summary>
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.dtEvenementRowDeletedHandler != null)) {
                    this.dtEvenementRowDeletedHandler(this, new dtEvenementRowChangeEvent(((dtEvenementRow)(e.Row)), e.Action));
                }
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class dtEvenementRow : global::System.Data.DataRow {

            /// <summary>
            /// Tests for DBNull before sync_date_debut is read, since that getter throws
            /// StrongTypingException on DBNull. For example, this returns true on a new row from
            /// NewdtEvenementRow.
            /// </summary>
            public bool Issync_date_debutNull() {
                return this.IsNull(this.tabledtEvenement.sync_date_debutColumn);
            }

            /// <summary>
            /// Clears sync_date_debut by storing DBNull, which the DateTime setter cannot do.
            /// Afterwards Issync_date_debutNull returns true and the getter throws.
            /// </summary>
            public void Setsync_date_debutNull() {
                this[this.tabledtEvenement.sync_date_debutColumn] = global::System.Convert.DBNull;
            }

            /// <summary>
            /// Same test for sync_date_fin, to call before reading its DateTime getter.
            /// </summary>
            public bool Issync_date_finNull() {
                return this.IsNull(this.tabledtEvenement.sync_date_finColumn);
            }

            /// <summary>
            /// Stores DBNull in sync_date_fin. The typed setter can only store a DateTime.
            /// </summary>
            public void Setsync_date_finNull() {
                this[this.tabledtEvenement.sync_date_finColumn] = global::System.Convert.DBNull;
            }

            /// <summary>
            /// Tests sync_lieu for DBNull. The string getter throws on DBNull rather than returning
            /// null.
            /// </summary>
            public bool Issync_lieuNull() {
                return this.IsNull(this.tabledtEvenement.sync_lieuColumn);
            }

            /// <summary>
            /// Stores DBNull in sync_lieu. After this, Issync_lieuNull returns true.
            /// </summary>
            public void Setsync_lieuNull() {
                this[this.tabledtEvenement.sync_lieuColumn] = global::System.Convert.DBNull;
            }
            
            /// <summary>
            /// Owning table, cached by the constructor. Every typed property finds its DataColumn
            /// through it.
            /// </summary>
            private dtEvenementDataTable tabledtEvenement;
            
            /// <summary>
            /// Called from NewRowFromBuilder during DataTable.NewRow. Casting Table to
            /// dtEvenementDataTable holds because that table built the row.
            /// </summary>
            internal dtEvenementRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledtEvenement = ((dtEvenementDataTable)(this.Table));
            }
            
            /// <summary>
            /// The getter casts the stored object to string. A DBNull value makes the cast throw
            /// InvalidCastException, which is rethrown as StrongTypingException naming the column
            /// and the table; on a new row, for example, reading ValuesArray throws until a string
            /// is assigned.
            /// </summary>
            public string ValuesArray {
                get {
                    try {
                        return ((string)(this[this.tabledtEvenement.ValuesArrayColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        // The original InvalidCastException is kept as the inner exception, so
                        // callers can still reach it.
                        throw new global::System.Data.StrongTypingException("The value for column \'ValuesArray\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                // The setter writes the current version. On a row already in Rows this raises
                // ColumnChanging and ColumnChanged, and an Unchanged row becomes Modified.
                set {
                    this[this.tabledtEvenement.ValuesArrayColumn] = value;
                }
            }
            
            /// <summary>
            /// Part of the relation key. Changing id_table or id_enreg on an event row changes
            /// which participant rows find it as their parent; for example, moving id_enreg from 42
            /// to 43 leaves participants still holding 42 without this parent.
            /// </summary>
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
            
            /// <summary>
            /// DateTime getter that throws StrongTypingException on DBNull. Callers can test first
            /// with IsNull(table.date_debutColumn).
            /// </summary>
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
            
            /// <summary>
            /// bool getter. A new row holds DBNull here, so reading journee_entiere before it is
            /// set throws instead of returning false.
            /// </summary>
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
            
            /// <summary>
            /// annule, agenda_annule and sync_annule are three separate bool columns, and setting
            /// one leaves the other two unchanged.
            /// </summary>
            public bool annule {
                get {
                    try {
                        return ((bool)(this[this.tabledtEvenement.annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annule\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.annuleColumn] = value;
                }
            }
            
            public bool agenda_annule {
                get {
                    try {
                        return ((bool)(this[this.tabledtEvenement.agenda_annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'agenda_annule\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.agenda_annuleColumn] = value;
                }
            }
            
            /// <summary>
            /// agenda_uid and agenda_uid_orga are two separate strings, and each throws on DBNull
            /// when read.
            /// </summary>
            public string agenda_uid {
                get {
                    try {
                        return ((string)(this[this.tabledtEvenement.agenda_uidColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'agenda_uid\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.agenda_uidColumn] = value;
                }
            }
            
            public string agenda_uid_orga {
                get {
                    try {
                        return ((string)(this[this.tabledtEvenement.agenda_uid_orgaColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'agenda_uid_orga\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.agenda_uid_orgaColumn] = value;
                }
            }
            
            public string lieu {
                get {
                    try {
                        return ((string)(this[this.tabledtEvenement.lieuColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lieu\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.lieuColumn] = value;
                }
            }
            
            public string description {
                get {
                    try {
                        return ((string)(this[this.tabledtEvenement.descriptionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'description\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.descriptionColumn] = value;
                }
            }
            
            /// <summary>
            /// short getter; the stored value must be a boxed short, which the typed setter
            /// guarantees.
            /// </summary>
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
            
            /// <summary>
            /// byte getter. The stored object must be a boxed byte, and the typed setter guarantees
            /// that; for example, reponse = 2 stores (byte)2, and reading it back returns 2.
            /// </summary>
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
            
            public byte statut {
                get {
                    try {
                        return ((byte)(this[this.tabledtEvenement.statutColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'statut\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.statutColumn] = value;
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
            
            /// <summary>
            /// DateTime getter for date_prevue_occurrence. It throws on DBNull like the other
            /// DateTime columns, and no conversion is applied to the stored value.
            /// </summary>
            public global::System.DateTime date_prevue_occurrence {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tabledtEvenement.date_prevue_occurrenceColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_prevue_occurrence\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.date_prevue_occurrenceColumn] = value;
                }
            }
            
            public byte id_origine_creation {
                get {
                    try {
                        return ((byte)(this[this.tabledtEvenement.id_origine_creationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_origine_creation\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.id_origine_creationColumn] = value;
                }
            }
            
            /// <summary>
            /// bool getter for sync_uid_non_trouve. A new row holds DBNull here, so reading it
            /// before it is set throws.
            /// </summary>
            public bool sync_uid_non_trouve {
                get {
                    try {
                        return ((bool)(this[this.tabledtEvenement.sync_uid_non_trouveColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_uid_non_trouve\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.sync_uid_non_trouveColumn] = value;
                }
            }
            
            public string sync_titre {
                get {
                    try {
                        return ((string)(this[this.tabledtEvenement.sync_titreColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_titre\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.sync_titreColumn] = value;
                }
            }
            
            public string sync_lieu {
                get {
                    try {
                        return ((string)(this[this.tabledtEvenement.sync_lieuColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_lieu\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.sync_lieuColumn] = value;
                }
            }
            
            /// <summary>
            /// Use with Issync_date_debutNull: test first, then read, so DBNull does not surface as
            /// a StrongTypingException.
            /// </summary>
            public global::System.DateTime sync_date_debut {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tabledtEvenement.sync_date_debutColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_date_debut\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.sync_date_debutColumn] = value;
                }
            }
            
            public global::System.DateTime sync_date_fin {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tabledtEvenement.sync_date_finColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_date_fin\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.sync_date_finColumn] = value;
                }
            }
            
            public bool sync_journee_entiere {
                get {
                    try {
                        return ((bool)(this[this.tabledtEvenement.sync_journee_entiereColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_journee_entiere\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.sync_journee_entiereColumn] = value;
                }
            }
            
            public bool sync_annule {
                get {
                    try {
                        return ((bool)(this[this.tabledtEvenement.sync_annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_annule\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.sync_annuleColumn] = value;
                }
            }
            
            /// <summary>
            /// DateTime getter for date_modif. Nothing in this table sets it automatically when
            /// other columns change.
            /// </summary>
            public global::System.DateTime date_modif {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tabledtEvenement.date_modifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_modif\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.date_modifColumn] = value;
                }
            }
            
            /// <summary>
            /// Returns the stored DateDebUtc as it is. It is not derived from date_debut.
            /// </summary>
            public global::System.DateTime DateDebUtc {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tabledtEvenement.DateDebUtcColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'DateDebUtc\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.DateDebUtcColumn] = value;
                }
            }
            
            public global::System.DateTime DateFinUtc {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tabledtEvenement.DateFinUtcColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'DateFinUtc\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.DateFinUtcColumn] = value;
                }
            }
            
            /// <summary>
            /// EstRecurrence is a string, not a bool, so a caller comparing it has to interpret the
            /// text itself.
            /// </summary>
            public string EstRecurrence {
                get {
                    try {
                        return ((string)(this[this.tabledtEvenement.EstRecurrenceColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'EstRecurrence\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.EstRecurrenceColumn] = value;
                }
            }
            
            public string ICalUid {
                get {
                    try {
                        return ((string)(this[this.tabledtEvenement.ICalUidColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ICalUid\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.ICalUidColumn] = value;
                }
            }
            
            public string ListeParticipant {
                get {
                    try {
                        return ((string)(this[this.tabledtEvenement.ListeParticipantColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ListeParticipant\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.ListeParticipantColumn] = value;
                }
            }
            
            /// <summary>
            /// String getter for TouteJournee. It is independent of the bool journee_entiere.
            /// </summary>
            public string TouteJournee {
                get {
                    try {
                        return ((string)(this[this.tabledtEvenement.TouteJourneeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'TouteJournee\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.TouteJourneeColumn] = value;
                }
            }
            
            /// <summary>
            /// Tests sync_titre for DBNull. To clear the value, store DBNull.Value through the
            /// indexer with sync_titreColumn.
            /// </summary>
            public bool Issync_titreNull() {
                return this.IsNull(this.tabledtEvenement.sync_titreColumn);
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class dtEvenementRowChangeEvent : global::System.EventArgs {
            
            /// <summary>
            /// The row and action are fixed at construction. The class exposes only getters, so
            /// handlers cannot change them.
            /// </summary>
            private dtEvenementRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            /// <summary>
            /// Wraps the row the table passes in together with the DataRowAction from the base
            /// event arguments.
            /// </summary>
            public dtEvenementRowChangeEvent(dtEvenementRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            /// <summary>
            /// The typed row affected. In the delete callbacks this is the row being deleted, or
            /// the row just deleted.
            /// </summary>
            public dtEvenementRow Row {
                get {
                    return this.eventRow;
                }
            }
            
            /// <summary>
            /// For the deleting and deleted callbacks this is DataRowAction.Delete.
            /// </summary>
            public global::System.Data.DataRowAction Action {
                get {
                    return this.eventAction;
                }
            }
        }
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class dtEvenement_participDataTable : global::System.Data.TypedTableBase<dtEvenement_participRow> {

            /// <summary>
            /// InitClass sets the participant column fields and InitVars rebinds them. Each public
            /// accessor returns its field.
            /// </summary>
            private global::System.Data.DataColumn columnid_enreg;

            public global::System.Data.DataColumn id_enregColumn {
                get {
                    return this.columnid_enreg;
                }
            }

            /// <summary>
            /// reponse here is the participant's own byte column, independent of the event table's
            /// reponse.
            /// </summary>
            private global::System.Data.DataColumn columnreponse;

            public global::System.Data.DataColumn reponseColumn {
                get {
                    return this.columnreponse;
                }
            }
            
            private global::System.Data.DataColumn columnannule;
            
            private global::System.Data.DataColumn columnid_table;
            
            private global::System.Data.DataColumn columnemail;
            
            private global::System.Data.DataColumn columnid_rdv_particip;
            
            /// <summary>
            /// TableName must stay dtEvenement_particip, to match the lookup in
            /// dsAgendaEvt2.InitVars and the text of the row getters' messages.
            /// </summary>
            public dtEvenement_participDataTable() {
                this.TableName = "dtEvenement_particip";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn annuleColumn {
                get {
                    return this.columnannule;
                }
            }
            
            public global::System.Data.DataColumn id_tableColumn {
                get {
                    return this.columnid_table;
                }
            }
            
            public global::System.Data.DataColumn emailColumn {
                get {
                    return this.columnemail;
                }
            }
            
            public global::System.Data.DataColumn id_rdv_participColumn {
                get {
                    return this.columnid_rdv_particip;
                }
            }
            
            /// <summary>
            /// Row count, including rows marked Deleted until AcceptChanges.
            /// </summary>
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            /// <summary>
            /// Casts Rows[index] to the typed row. An index outside 0 to Count-1 throws
            /// IndexOutOfRangeException.
            /// </summary>
            public dtEvenement_participRow this[int index] {
                get {
                    return ((dtEvenement_participRow)(this.Rows[index]));
                }
            }
            
            /// <summary>
            /// Rows.Add attaches a row made by NewdtEvenement_participRow, and adding a row that
            /// already belongs to a table throws ArgumentException. Because the relation has no
            /// foreign key, a row whose (id_table, id_enreg) matches no event is still accepted.
            /// </summary>
            public void AdddtEvenement_participRow(dtEvenement_participRow row) {
                this.Rows.Add(row);
            }
            
            /// <summary>
            /// Returns a detached participant row with DBNull in all six columns, ready to be
            /// filled and passed to AdddtEvenement_participRow.
            /// </summary>
            public dtEvenement_participRow NewdtEvenement_participRow() {
                return ((dtEvenement_participRow)(this.NewRow()));
            }
            
            /// <summary>
            /// base.Clone returns a table of this type with the same columns and no rows. InitVars
            /// then rebinds the six column fields by name, so the accessors point at the clone's
            /// own columns.
            /// </summary>
            public override global::System.Data.DataTable Clone() {
                dtEvenement_participDataTable cln = ((dtEvenement_participDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            /// <summary>
            /// The base clone and copy operations call this to get a new table of this typed class
            /// rather than a plain DataTable.
            /// </summary>
            protected override global::System.Data.DataTable CreateInstance() {
                return new dtEvenement_participDataTable();
            }
            
            /// <summary>
            /// Rebinds the fields by column name. Its order differs from InitClass, which does no
            /// harm because lookup is by name. A name that is not found leaves its field null.
            /// </summary>
            internal void InitVars() {
                this.columnannule = base.Columns["annule"];
                this.columnid_table = base.Columns["id_table"];
                this.columnemail = base.Columns["email"];
                this.columnid_rdv_particip = base.Columns["id_rdv_particip"];
                this.columnid_enreg = base.Columns["id_enreg"];
                this.columnreponse = base.Columns["reponse"];
            }
            
            /// <summary>
            /// Adds six columns with no key, no AllowDBNull restriction and no constraint. The
            /// ordinal order is annule, id_table, email, id_rdv_particip, id_enreg, reponse, and
            /// Rows.Add(object[]) expects values in that order.
            /// </summary>
            private void InitClass() {
                this.columnannule = new global::System.Data.DataColumn("annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannule);
                // short column, matching the event id_table. Together with id_enreg it forms the
                // child columns of the relation.
                this.columnid_table = new global::System.Data.DataColumn("id_table", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_table);
                this.columnemail = new global::System.Data.DataColumn("email", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnemail);
                this.columnid_rdv_particip = new global::System.Data.DataColumn("id_rdv_particip", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_rdv_particip);
                // int column, matching the event id_enreg, the second child column of the
                // relation.
                this.columnid_enreg = new global::System.Data.DataColumn("id_enreg", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_enreg);
                this.columnreponse = new global::System.Data.DataColumn("reponse", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnreponse);
            }
            
            /// <summary>
            /// Builds each participant row as dtEvenement_participRow, so the casts in the indexer
            /// and in NewdtEvenement_participRow hold.
            /// </summary>
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new dtEvenement_participRow(builder);
            }
            
            /// <summary>
            /// Gives the base class the participant row type, which it uses when it builds arrays
            /// of rows.
            /// </summary>
            protected override global::System.Type GetRowType() {
                return typeof(dtEvenement_participRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class dtEvenement_participRow : global::System.Data.DataRow {

            /// <summary>
            /// Child key column. For example, a participant with id_table 3 and id_enreg 42 finds,
            /// through dtEvenement_participRow's parent property, the event row holding the same
            /// pair.
            /// </summary>
            public int id_enreg {
                get {
                    try {
                        return ((int)(this[this.tabledtEvenement_particip.id_enregColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_enreg\' in table \'dtEvenement_particip\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement_particip.id_enregColumn] = value;
                }
            }

            /// <summary>
            /// byte getter for the participant reponse. On DBNull it throws StrongTypingException
            /// rather than returning 0.
            /// </summary>
            public byte reponse {
                get {
                    try {
                        return ((byte)(this[this.tabledtEvenement_particip.reponseColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'reponse\' in table \'dtEvenement_particip\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement_particip.reponseColumn] = value;
                }
            }
            
            /// <summary>
            /// Owning participant table, cached by the constructor and used by every property to
            /// find its column.
            /// </summary>
            private dtEvenement_participDataTable tabledtEvenement_particip;
            
            /// <summary>
            /// Called when the participant table builds a row. The cast of Table holds because only
            /// that table's NewRowFromBuilder creates these rows.
            /// </summary>
            internal dtEvenement_participRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledtEvenement_particip = ((dtEvenement_participDataTable)(this.Table));
            }
            
            /// <summary>
            /// bool getter for the participant's annule. It is independent of annule on the parent
            /// event row.
            /// </summary>
            public bool annule {
                get {
                    try {
                        return ((bool)(this[this.tabledtEvenement_particip.annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annule\' in table \'dtEvenement_particip\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement_particip.annuleColumn] = value;
                }
            }
            
            /// <summary>The event of the same table and record.</summary>
            public dtEvenementRow dtEvenementRowParent {
                // Finds the parent through the relation by the name given in
                // dsAgendaEvt2.InitClass, so the two strings must stay identical, and the table
                // must belong to a dsAgendaEvt2 that holds that relation. It returns null when no
                // event row has the same (id_table, id_enreg); for example, a participant holding
                // (3, 43) gets null while the events hold only (3, 42).
                get {
                    return ((dtEvenementRow)(this.GetParentRow("dtEvenement_dtEvenement_particip")));
                }
            }
            
            /// <summary>
            /// String getter for email. It throws StrongTypingException on DBNull.
            /// </summary>
            public string email {
                get {
                    try {
                        return ((string)(this[this.tabledtEvenement_particip.emailColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'email\' in table \'dtEvenement_particip\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement_particip.emailColumn] = value;
                }
            }
            
            /// <summary>
            /// int getter for id_rdv_particip. It is not part of any key or relation here, so
            /// duplicates are allowed.
            /// </summary>
            public int id_rdv_particip {
                get {
                    try {
                        return ((int)(this[this.tabledtEvenement_particip.id_rdv_participColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_rdv_particip\' in table \'dtEvenement_particip\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement_particip.id_rdv_participColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class dtEvenement_participRowChangeEvent : global::System.EventArgs {
            
            /// <summary>
            /// The typed participant row, fixed when the argument is created.
            /// </summary>
            private dtEvenement_participRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            /// <summary>
            /// Stores the participant row and the action for handlers of
            /// dtEvenement_participRowChangeEventHandler.
            /// </summary>
            public dtEvenement_participRowChangeEvent(dtEvenement_participRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public dtEvenement_participRow Row {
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
        public partial class dtEvtSynchroniseDataTable : global::System.Data.TypedTableBase<dtEvtSynchroniseRow> {

            /// <summary>
            /// InitClass sets these column fields and InitVars rebinds them. Each accessor returns
            /// its field unchanged.
            /// </summary>
            private global::System.Data.DataColumn columnagenda_uid;

            public global::System.Data.DataColumn agenda_uidColumn {
                get {
                    return this.columnagenda_uid;
                }
            }

            private global::System.Data.DataColumn columnid_enreg;

            public global::System.Data.DataColumn id_enregColumn {
                get {
                    return this.columnid_enreg;
                }
            }

            private global::System.Data.DataColumn columntitre;

            public global::System.Data.DataColumn titreColumn {
                get {
                    return this.columntitre;
                }
            }
            
            private global::System.Data.DataColumn columnid_table;
            
            private global::System.Data.DataColumn columnid_user_agenda;
            
            /// <summary>
            /// Field for the bool planifie column, the only column here with no counterpart name in
            /// the event table.
            /// </summary>
            private global::System.Data.DataColumn columnplanifie;
            
            /// <summary>
            /// TableName must stay dtEvtSynchronise, to match the lookup in dsAgendaEvt2.InitVars.
            /// </summary>
            public dtEvtSynchroniseDataTable() {
                this.TableName = "dtEvtSynchronise";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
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
            
            public global::System.Data.DataColumn planifieColumn {
                get {
                    return this.columnplanifie;
                }
            }
            
            /// <summary>
            /// Row count, including rows marked Deleted until AcceptChanges.
            /// </summary>
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            /// <summary>
            /// Casts Rows[index] to dtEvtSynchroniseRow. An out-of-range index throws
            /// IndexOutOfRangeException.
            /// </summary>
            public dtEvtSynchroniseRow this[int index] {
                get {
                    return ((dtEvtSynchroniseRow)(this.Rows[index]));
                }
            }
            
            /// <summary>
            /// Attaches a row from NewdtEvtSynchroniseRow. With no key on this table, a row
            /// repeating an existing (id_table, id_enreg) pair is accepted.
            /// </summary>
            public void AdddtEvtSynchroniseRow(dtEvtSynchroniseRow row) {
                this.Rows.Add(row);
            }
            
            /// <summary>
            /// Returns a detached row with DBNull in every column. It is not in Rows until
            /// AdddtEvtSynchroniseRow is called.
            /// </summary>
            public dtEvtSynchroniseRow NewdtEvtSynchroniseRow() {
                return ((dtEvtSynchroniseRow)(this.NewRow()));
            }
            
            /// <summary>
            /// Copies the columns without rows through base.Clone, then rebinds the column fields
            /// by name with InitVars.
            /// </summary>
            public override global::System.Data.DataTable Clone() {
                dtEvtSynchroniseDataTable cln = ((dtEvtSynchroniseDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            /// <summary>
            /// Lets base copy operations create a dtEvtSynchroniseDataTable instead of a plain
            /// DataTable.
            /// </summary>
            protected override global::System.Data.DataTable CreateInstance() {
                return new dtEvtSynchroniseDataTable();
            }
            
            /// <summary>
            /// Looks each column up by name, so a renamed column in InitClass would leave its field
            /// null here.
            /// </summary>
            internal void InitVars() {
                this.columnid_table = base.Columns["id_table"];
                this.columnid_user_agenda = base.Columns["id_user_agenda"];
                this.columnplanifie = base.Columns["planifie"];
                this.columnagenda_uid = base.Columns["agenda_uid"];
                this.columnid_enreg = base.Columns["id_enreg"];
                this.columntitre = base.Columns["titre"];
            }
            
            /// <summary>
            /// Adds six columns, in ordinal order id_table, id_user_agenda, planifie, agenda_uid,
            /// id_enreg, titre. No relation uses them, so id_table and id_enreg here do not link to
            /// dtEvenement rows, and with no key the same pair may appear in several rows.
            /// </summary>
            private void InitClass() {
                this.columnid_table = new global::System.Data.DataColumn("id_table", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_table);
                this.columnid_user_agenda = new global::System.Data.DataColumn("id_user_agenda", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_agenda);
                this.columnplanifie = new global::System.Data.DataColumn("planifie", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnplanifie);
                this.columnagenda_uid = new global::System.Data.DataColumn("agenda_uid", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnagenda_uid);
                this.columnid_enreg = new global::System.Data.DataColumn("id_enreg", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_enreg);
                this.columntitre = new global::System.Data.DataColumn("titre", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columntitre);
            }
            
            /// <summary>
            /// Builds each row of this table as dtEvtSynchroniseRow, so the typed casts elsewhere
            /// in the table hold.
            /// </summary>
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new dtEvtSynchroniseRow(builder);
            }
            
            /// <summary>
            /// Gives the base class the row type, which it uses when it builds arrays of rows.
            /// </summary>
            protected override global::System.Type GetRowType() {
                return typeof(dtEvtSynchroniseRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class dtEvtSynchroniseRow : global::System.Data.DataRow {

            /// <summary>
            /// String getter for agenda_uid. It throws StrongTypingException on DBNull rather than
            /// returning null.
            /// </summary>
            public string agenda_uid {
                get {
                    try {
                        return ((string)(this[this.tabledtEvtSynchronise.agenda_uidColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'agenda_uid\' in table \'dtEvtSynchronise\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvtSynchronise.agenda_uidColumn] = value;
                }
            }

            /// <summary>
            /// int getter for id_enreg. It is not linked by any relation to the event table's
            /// id_enreg.
            /// </summary>
            public int id_enreg {
                get {
                    try {
                        return ((int)(this[this.tabledtEvtSynchronise.id_enregColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_enreg\' in table \'dtEvtSynchronise\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvtSynchronise.id_enregColumn] = value;
                }
            }

            /// <summary>
            /// String getter for titre. It is not kept in step with titre on any event row.
            /// </summary>
            public string titre {
                get {
                    try {
                        return ((string)(this[this.tabledtEvtSynchronise.titreColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'titre\' in table \'dtEvtSynchronise\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvtSynchronise.titreColumn] = value;
                }
            }
            
            /// <summary>
            /// Owning table, cached by the constructor. All properties of this row find their
            /// column through it.
            /// </summary>
            private dtEvtSynchroniseDataTable tabledtEvtSynchronise;
            
            /// <summary>
            /// Called when the table builds a row. The cast of Table to dtEvtSynchroniseDataTable
            /// holds because that table created the row.
            /// </summary>
            internal dtEvtSynchroniseRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledtEvtSynchronise = ((dtEvtSynchroniseDataTable)(this.Table));
            }
            
            /// <summary>
            /// short getter for id_table. It throws on DBNull, like every other property of this
            /// row.
            /// </summary>
            public short id_table {
                get {
                    try {
                        return ((short)(this[this.tabledtEvtSynchronise.id_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_table\' in table \'dtEvtSynchronise\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvtSynchronise.id_tableColumn] = value;
                }
            }
            
            /// <summary>
            /// short getter for id_user_agenda, in the range -32768 to 32767.
            /// </summary>
            public short id_user_agenda {
                get {
                    try {
                        return ((short)(this[this.tabledtEvtSynchronise.id_user_agendaColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user_agenda\' in table \'dtEvtSynchronise\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvtSynchronise.id_user_agendaColumn] = value;
                }
            }
            
            /// <summary>
            /// bool getter for planifie. On a new row it throws until a value is set, rather than
            /// returning false.
            /// </summary>
            public bool planifie {
                get {
                    try {
                        return ((bool)(this[this.tabledtEvtSynchronise.planifieColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'planifie\' in table \'dtEvtSynchronise\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvtSynchronise.planifieColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class dtEvtSynchroniseRowChangeEvent : global::System.EventArgs {
            
            /// <summary>
            /// The typed row carried by the argument, set once in the constructor.
            /// </summary>
            private dtEvtSynchroniseRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            /// <summary>
            /// Stores the row and action for handlers of dtEvtSynchroniseRowChangeEventHandler.
            /// </summary>
            public dtEvtSynchroniseRowChangeEvent(dtEvtSynchroniseRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public dtEvtSynchroniseRow Row {
                get {
                    return this.eventRow;
                }
            }
            
            /// <summary>
            /// The DataRowAction that came with the row, fixed at construction.
            /// </summary>
            public global::System.Data.DataRowAction Action {
                get {
                    return this.eventAction;
                }
            }
        }
        
    }
}
#pragma warning restore 1591
