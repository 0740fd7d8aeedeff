/*
 * Holds data in memory as an ADO.NET DataSet with three typed tables, complement, crmd_rdv and
 * crmd_rdv_particip. Each table class exposes its columns as DataColumn properties, and each row
 * class reads and writes cells through typed properties. The dataset constructor and each table
 * constructor wrap InitClass in BeginInit and EndInit, and InitClass builds the tables or columns
 * and caches them in fields. Clone, on the dataset and on each table, calls the base clone and
 * then InitVars, which re-reads those fields by name so the typed accessors point at the copy.
 * Typed getters turn an InvalidCastException, such as one from a DBNull cell, into a
 * StrongTypingException, so nullable cells must be tested before they are read.
 */
#pragma warning disable 1591
// Generated from the parts' uses of dsRdv0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsRdv0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsRdv0 : global::System.Data.DataSet {
        
        /// <summary>
        /// Cached references to the three tables; InitClass sets them on construction and InitVars
        /// resets them after Clone. The public table properties return these fields directly and
        /// never look the table up in base.Tables, so a stale field would return a table that does
        /// not belong to this dataset.
        /// </summary>
        private complementDataTable tablecomplement;
        
        private crmd_rdvDataTable tablecrmd_rdv;
        
        private crmd_rdv_participDataTable tablecrmd_rdv_particip;
        
        /// <summary>
        /// InitClass runs between BeginInit and EndInit, so the dataset is in its initializing
        /// state while the tables are created and added. Until InitClass has run, the three table
        /// fields are null and the table properties return null.
        /// </summary>
        public dsRdv0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        /// <summary>
        /// Returns the cached field, so after Clone it is right only because Clone calls InitVars.
        /// Browsable(false) keeps the table out of a property grid, and
        /// DesignerSerializationVisibility.Content tells a designer to serialize the table's
        /// contents rather than the reference.
        /// </summary>
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public complementDataTable complement {
            get {
                return this.tablecomplement;
            }
        }
        
        /// <summary>
        /// Same pattern as complement: returns the cached crmd_rdv table field, which InitClass or
        /// InitVars sets.
        /// </summary>
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_rdvDataTable crmd_rdv {
            get {
                return this.tablecrmd_rdv;
            }
        }
        
        /// <summary>
        /// Returns the cached crmd_rdv_particip table, the only table in this document with a key
        /// declared in the InitClass shown here.
        /// </summary>
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_rdv_participDataTable crmd_rdv_particip {
            get {
                return this.tablecrmd_rdv_particip;
            }
        }
        
        /// <summary>
        /// base.Clone builds a new dsRdv0 with the same schema but no rows. Its table fields would
        /// not refer to the clone's own tables, so InitVars re-reads them from the clone's Tables
        /// collection. Example: after var c = (dsRdv0)ds.Clone(), c.crmd_rdv.Count is 0, and rows
        /// added through c.crmd_rdv go into c and leave ds unchanged.
        /// </summary>
        public override global::System.Data.DataSet Clone() {
            dsRdv0 cln = ((dsRdv0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        /// <summary>
        /// Looks each table up by the exact name its constructor assigned. A name that is absent
        /// gives a null field, and the null check then skips that table's own InitVars. A table
        /// stored under that name but of another class would make the cast throw
        /// InvalidCastException. Each table's InitVars in turn rebinds its column fields, so the
        /// whole chain of typed accessors refers to the current instance.
        /// </summary>
        internal void InitVars() {
            this.tablecomplement = ((complementDataTable)(base.Tables["complement"]));
            if ((this.tablecomplement != null)) {
                this.tablecomplement.InitVars();
            }
            this.tablecrmd_rdv = ((crmd_rdvDataTable)(base.Tables["crmd_rdv"]));
            if ((this.tablecrmd_rdv != null)) {
                this.tablecrmd_rdv.InitVars();
            }
            this.tablecrmd_rdv_particip = ((crmd_rdv_participDataTable)(base.Tables["crmd_rdv_particip"]));
            if ((this.tablecrmd_rdv_particip != null)) {
                this.tablecrmd_rdv_particip.InitVars();
            }
        }
        
        /// <summary>
        /// DataSetName also becomes the root element name when the dataset is written as XML,
        /// matching the XmlRoot attribute. EnforceConstraints is true, so the unique key on
        /// crmd_rdv_particip is checked as rows are added or changed, not deferred. Tables are
        /// added in this order, so Tables[0] is complement, Tables[1] is crmd_rdv and Tables[2] is
        /// crmd_rdv_particip.
        /// </summary>
        private void InitClass() {
            this.DataSetName = "dsRdv0";
            this.EnforceConstraints = true;
            this.tablecomplement = new complementDataTable();
            base.Tables.Add(this.tablecomplement);
            this.tablecrmd_rdv = new crmd_rdvDataTable();
            base.Tables.Add(this.tablecrmd_rdv);
            this.tablecrmd_rdv_particip = new crmd_rdv_participDataTable();
            base.Tables.Add(this.tablecrmd_rdv_particip);
        }
        
        /// <summary>
        /// Handler signatures for the three tables; each receives the sender and an event object
        /// carrying the typed row and the DataRowAction that applies to it.
        /// </summary>
        public delegate void complementRowChangeEventHandler(object sender, complementRowChangeEvent e);
        
        public delegate void crmd_rdvRowChangeEventHandler(object sender, crmd_rdvRowChangeEvent e);
        
        public delegate void crmd_rdv_participRowChangeEventHandler(object sender, crmd_rdv_participRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class complementDataTable : global::System.Data.TypedTableBase<complementRow> {
            
            /// <summary>
            /// Column references cached by InitClass and reset by InitVars; the row properties
            /// index cells through these objects rather than by name.
            /// </summary>
            private global::System.Data.DataColumn columnlib_societe;
            
            private global::System.Data.DataColumn columnobjet_opport;
            
            /// <summary>
            /// TableName is set before InitClass. The dataset's InitVars finds this table under the
            /// name "complement", so renaming it would leave the dataset field null after a Clone.
            /// </summary>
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
            
            /// <summary>
            /// Same as Rows.Count, so it also counts rows marked Deleted that remain in the
            /// collection until AcceptChanges removes them.
            /// </summary>
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            /// <summary>
            /// Valid indexes run from 0 to Count - 1, and any other index makes Rows throw
            /// IndexOutOfRangeException. The cast relies on NewRowFromBuilder creating
            /// complementRow instances for this table.
            /// </summary>
            public complementRow this[int index] {
                get {
                    return ((complementRow)(this.Rows[index]));
                }
            }
            
            /// <summary>
            /// The row must come from NewcomplementRow on this same table and must not have been
            /// added yet. Adding a row that belongs to another table, or adding the same row twice,
            /// makes DataRowCollection.Add throw ArgumentException.
            /// </summary>
            public void AddcomplementRow(complementRow row) {
                this.Rows.Add(row);
            }
            
            /// <summary>
            /// Returns a detached row built through NewRowFromBuilder; it is not counted until
            /// AddcomplementRow is called. No column here has a default value, so both cells start
            /// as DBNull and reading either property before assigning it throws
            /// StrongTypingException.
            /// </summary>
            public complementRow NewcomplementRow() {
                return ((complementRow)(this.NewRow()));
            }
            
            /// <summary>
            /// base.Clone copies the columns but not the rows into a fresh complementDataTable made
            /// by CreateInstance. InitVars then points the column fields at the clone's own
            /// columns, so the typed properties of rows in the clone index the right table.
            /// </summary>
            public override global::System.Data.DataTable Clone() {
                complementDataTable cln = ((complementDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            /// <summary>
            /// Lets the base clone and copy logic create an instance of this derived class, which
            /// is what makes the cast in Clone succeed.
            /// </summary>
            protected override global::System.Data.DataTable CreateInstance() {
                return new complementDataTable();
            }
            
            /// <summary>
            /// Looks both columns up by name. A column missing from Columns leaves its field null
            /// rather than throwing here.
            /// </summary>
            internal void InitVars() {
                this.columnlib_societe = base.Columns["lib_societe"];
                this.columnobjet_opport = base.Columns["objet_opport"];
            }
            
            /// <summary>
            /// Both columns are strings mapped as XML elements. No key, unique constraint or
            /// AllowDBNull restriction is set, so duplicate rows and null cells are accepted, and
            /// the table offers no Find method.
            /// </summary>
            private void InitClass() {
                this.columnlib_societe = new global::System.Data.DataColumn("lib_societe", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_societe);
                this.columnobjet_opport = new global::System.Data.DataColumn("objet_opport", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnobjet_opport);
            }
            
            /// <summary>
            /// NewRow calls this hook, which is how NewcomplementRow obtains a typed complementRow
            /// instead of a plain DataRow.
            /// </summary>
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new complementRow(builder);
            }
            
            /// <summary>
            /// Tells the base class which row type this table produces, matching the type built in
            /// NewRowFromBuilder.
            /// </summary>
            protected override global::System.Type GetRowType() {
                return typeof(complementRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class complementRow : global::System.Data.DataRow {
            
            /// <summary>
            /// Owning table, cast once in the constructor; each property reads its column object
            /// from here instead of looking the column up by name.
            /// </summary>
            private complementDataTable tablecomplement;
            
            /// <summary>
            /// Internal, so outside this assembly rows are created only through the table's NewRow
            /// path. The builder attaches the row to its table, which is why this.Table is already
            /// the owning complementDataTable here.
            /// </summary>
            internal complementRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecomplement = ((complementDataTable)(this.Table));
            }
            
            /// <summary>
            /// The getter casts the boxed cell value. A DBNull cell makes the cast throw
            /// InvalidCastException, which is rethrown as StrongTypingException with the original
            /// as the inner exception. Example: on a new row with nothing assigned, reading
            /// lib_societe throws, while row.IsNull(table.lib_societeColumn) returns true.
            /// </summary>
            public string lib_societe {
                get {
                    try {
                        return ((string)(this[this.tablecomplement.lib_societeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_societe\' in table \'complement\' is DBNull.", e);
                    }
                }
                // Writes through the DataRow indexer, which raises the table's column and row
                // changing events. If the row was Unchanged, its RowState becomes Modified.
                set {
                    this[this.tablecomplement.lib_societeColumn] = value;
                }
            }
            
            /// <summary>
            /// Same read and write pattern as lib_societe, applied to the objet_opport string
            /// column.
            /// </summary>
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
            
            /// <summary>
            /// The row and action are set only by the constructor and exposed through read-only
            /// properties, so an event object cannot be changed after it is created.
            /// </summary>
            private complementRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            /// <summary>
            /// Stores the row together with the DataRowAction, such as Add, Change or Delete, that
            /// the handler is being told about.
            /// </summary>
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
            
            /// <summary>
            /// One cached DataColumn per crmd_rdv column, forty in all. The row class reads cells
            /// through these fields, so each must refer to a column of this same table instance.
            /// </summary>
            private global::System.Data.DataColumn columnid_rdv;
            
            private global::System.Data.DataColumn columnid_env;
            
            private global::System.Data.DataColumn columnannule;
            
            private global::System.Data.DataColumn columnconfirme;
            
            private global::System.Data.DataColumn columnid_fam_rdv;
            
            private global::System.Data.DataColumn columnid_societe;
            
            private global::System.Data.DataColumn columndate_debut;
            
            private global::System.Data.DataColumn columndate_fin;
            
            private global::System.Data.DataColumn columnjournee_entiere;
            
            private global::System.Data.DataColumn columntimezone;
            
            private global::System.Data.DataColumn columntitre;
            
            private global::System.Data.DataColumn columnlieu;
            
            private global::System.Data.DataColumn columndescription;
            
            private global::System.Data.DataColumn columnagenda_uid;
            
            private global::System.Data.DataColumn columnagenda_uid_orga;
            
            private global::System.Data.DataColumn columnagenda_a_synchroniser;
            
            private global::System.Data.DataColumn columnagenda_annule;
            
            private global::System.Data.DataColumn columnsync_uid_non_trouve;
            
            private global::System.Data.DataColumn columnsync_annule;
            
            private global::System.Data.DataColumn columnsync_date_debut;
            
            private global::System.Data.DataColumn columnsync_date_fin;
            
            private global::System.Data.DataColumn columnsync_titre;
            
            private global::System.Data.DataColumn columnsync_lieu;
            
            private global::System.Data.DataColumn columnid_user_creation;
            
            private global::System.Data.DataColumn columnid_user_modif;
            
            private global::System.Data.DataColumn columndate_creation;
            
            private global::System.Data.DataColumn columndate_modif;
            
            private global::System.Data.DataColumn columndate_consultation;
            
            private global::System.Data.DataColumn columnsync_journee_entiere;
            
            private global::System.Data.DataColumn columnnote;
            
            private global::System.Data.DataColumn columnid_opport;
            
            private global::System.Data.DataColumn columnid_user_agenda;
            
            private global::System.Data.DataColumn columnid_origine_creation;
            
            private global::System.Data.DataColumn columnemail_invitation;
            
            private global::System.Data.DataColumn columnid_user_organisateur;
            
            private global::System.Data.DataColumn columninvitation;
            
            private global::System.Data.DataColumn columnreponse;
            
            private global::System.Data.DataColumn columnoccurrence;
            
            private global::System.Data.DataColumn columndate_prevue_occurrence;
            
            private global::System.Data.DataColumn columnData;
            
            private crmd_rdvRowChangeEventHandler crmd_rdvRowChangedHandler;
            
            private crmd_rdvRowChangeEventHandler crmd_rdvRowChangingHandler;
            
            private crmd_rdvRowChangeEventHandler crmd_rdvRowDeletedHandler;
            
            /// <summary>
            /// TableName is set to "crmd_rdv" first because the dataset's InitVars finds this table
            /// by that name. InitClass then runs inside BeginInit and EndInit to create the column
            /// objects.
            /// </summary>
            public crmd_rdvDataTable() {
                this.TableName = "crmd_rdv";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            /// <summary>
            /// Each column property returns its cached field unchanged. The typed row properties
            /// index cells through these properties, and callers can pass them to IsNull or to the
            /// base indexer.
            /// </summary>
            public global::System.Data.DataColumn id_rdvColumn {
                get {
                    return this.columnid_rdv;
                }
            }
            
            public global::System.Data.DataColumn id_envColumn {
                get {
                    return this.columnid_env;
                }
            }
            
            public global::System.Data.DataColumn annuleColumn {
                get {
                    return this.columnannule;
                }
            }
            
            public global::System.Data.DataColumn confirmeColumn {
                get {
                    return this.columnconfirme;
                }
            }
            
            public global::System.Data.DataColumn id_fam_rdvColumn {
                get {
                    return this.columnid_fam_rdv;
                }
            }
            
            public global::System.Data.DataColumn id_societeColumn {
                get {
                    return this.columnid_societe;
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
            
            public global::System.Data.DataColumn timezoneColumn {
                get {
                    return this.columntimezone;
                }
            }
            
            public global::System.Data.DataColumn titreColumn {
                get {
                    return this.columntitre;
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
            
            public global::System.Data.DataColumn agenda_a_synchroniserColumn {
                get {
                    return this.columnagenda_a_synchroniser;
                }
            }
            
            public global::System.Data.DataColumn agenda_annuleColumn {
                get {
                    return this.columnagenda_annule;
                }
            }
            
            public global::System.Data.DataColumn sync_uid_non_trouveColumn {
                get {
                    return this.columnsync_uid_non_trouve;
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
            
            public global::System.Data.DataColumn sync_journee_entiereColumn {
                get {
                    return this.columnsync_journee_entiere;
                }
            }
            
            public global::System.Data.DataColumn noteColumn {
                get {
                    return this.columnnote;
                }
            }
            
            public global::System.Data.DataColumn id_opportColumn {
                get {
                    return this.columnid_opport;
                }
            }
            
            public global::System.Data.DataColumn id_user_agendaColumn {
                get {
                    return this.columnid_user_agenda;
                }
            }
            
            public global::System.Data.DataColumn id_origine_creationColumn {
                get {
                    return this.columnid_origine_creation;
                }
            }
            
            public global::System.Data.DataColumn email_invitationColumn {
                get {
                    return this.columnemail_invitation;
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
            
            public global::System.Data.DataColumn reponseColumn {
                get {
                    return this.columnreponse;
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
            
            /// <summary>
            /// Returns the column named "Data", which the row's Data property reads as a string.
            /// </summary>
            public global::System.Data.DataColumn DataColumn {
                get {
                    return this.columnData;
                }
            }
            
            /// <summary>
            /// Same as Rows.Count, so rows marked Deleted but not yet removed by AcceptChanges are
            /// still counted.
            /// </summary>
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            /// <summary>
            /// Valid indexes run from 0 to Count - 1, and any other index throws
            /// IndexOutOfRangeException from Rows.
            /// </summary>
            public crmd_rdvRow this[int index] {
                get {
                    return ((crmd_rdvRow)(this.Rows[index]));
                }
            }
            
            /// <summary>
            /// The row must belong to this table and must not already be in Rows; otherwise
            /// DataRowCollection.Add throws ArgumentException.
            /// </summary>
            public void Addcrmd_rdvRow(crmd_rdvRow row) {
                this.Rows.Add(row);
            }
            
            /// <summary>
            /// Rows.Find looks the value up through the table's primary key and returns null when
            /// no row matches. It throws MissingPrimaryKeyException if the table has no primary
            /// key. Example: FindByid_rdv(42) returns the row keyed 42, or null if there is none.
            /// </summary>
            public crmd_rdvRow FindByid_rdv(int id_rdv) {
                return ((crmd_rdvRow)(this.Rows.Find(new object[] {
                            id_rdv})));
            }
            
            /// <summary>
            /// base.Clone creates an empty crmd_rdvDataTable through CreateInstance and copies the
            /// schema into it. InitVars then rebinds the forty column fields to the clone's
            /// columns.
            /// </summary>
            public override global::System.Data.DataTable Clone() {
                crmd_rdvDataTable cln = ((crmd_rdvDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            /// <summary>
            /// Lets the base clone logic create this derived type, so the cast in Clone succeeds.
            /// </summary>
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_rdvDataTable();
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_rdvRow : global::System.Data.DataRow {
            
            /// <summary>
            /// Owning table, cast once in the constructor and used by every property to reach its
            /// column object.
            /// </summary>
            private crmd_rdvDataTable tablecrmd_rdv;
            
            /// <summary>
            /// The builder has already attached the row to its table, so this.Table is the
            /// crmd_rdvDataTable that created it.
            /// </summary>
            internal crmd_rdvRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_rdv = ((crmd_rdvDataTable)(this.Table));
            }
            
            /// <summary>
            /// The int cast is an unboxing conversion, so it succeeds only when the cell holds a
            /// boxed int. A DBNull cell makes it throw, and the exception is rethrown as
            /// StrongTypingException. Because the return type is a non-nullable int, a missing key
            /// value cannot be returned as null.
            /// </summary>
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
            
            /// <summary>
            /// The byte cast is an unboxing conversion, so the cell must hold a boxed byte. A
            /// DBNull cell gives StrongTypingException.
            /// </summary>
            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_rdv.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.id_envColumn] = value;
                }
            }
            
            /// <summary>
            /// Unboxes a bool; a DBNull cell gives StrongTypingException rather than false.
            /// </summary>
            public bool annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_rdv.annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annule\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.annuleColumn] = value;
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
            
            /// <summary>
            /// Unboxes a DateTime. A DBNull cell gives StrongTypingException and never
            /// DateTime.MinValue.
            /// </summary>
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
            
            /// <summary>
            /// Casts the cell to string. An empty string is a valid value, while DBNull throws
            /// StrongTypingException.
            /// </summary>
            public string timezone {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_rdv.timezoneColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'timezone\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.timezoneColumn] = value;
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
            
            public bool agenda_a_synchroniser {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_rdv.agenda_a_synchroniserColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'agenda_a_synchroniser\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.agenda_a_synchroniserColumn] = value;
                }
            }
            
            public bool agenda_annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_rdv.agenda_annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'agenda_annule\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.agenda_annuleColumn] = value;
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
            
            /// <summary>
            /// Unboxes a short, the same width as id_user in crmd_rdv_particip, so values can be
            /// compared directly across the two tables.
            /// </summary>
            public short id_user_creation {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_rdv.id_user_creationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user_creation\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.id_user_creationColumn] = value;
                }
            }
            
            public short id_user_modif {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_rdv.id_user_modifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user_modif\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.id_user_modifColumn] = value;
                }
            }
            
            public global::System.DateTime date_creation {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_rdv.date_creationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_creation\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.date_creationColumn] = value;
                }
            }
            
            public global::System.DateTime date_modif {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_rdv.date_modifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_modif\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.date_modifColumn] = value;
                }
            }
            
            public global::System.DateTime date_consultation {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_rdv.date_consultationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_consultation\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.date_consultationColumn] = value;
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
            
            public string note {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_rdv.noteColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'note\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.noteColumn] = value;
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
            
            /// <summary>
            /// Casts the cell to string and throws StrongTypingException on DBNull. Call
            /// Isemail_invitationNull first when the cell may be empty.
            /// </summary>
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
            
            /// <summary>
            /// Unboxes a DateTime and throws StrongTypingException on DBNull.
            /// Isemail_invitationNull and Isdate_prevue_occurrenceNull are the only null-check
            /// helpers in this class, so guard this read with Isdate_prevue_occurrenceNull.
            /// </summary>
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
            
            /// <summary>
            /// Casts the cell named "Data" to string and throws StrongTypingException when the cell
            /// holds DBNull.
            /// </summary>
            public string Data {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_rdv.DataColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Data\' in table \'crmd_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv.DataColumn] = value;
                }
            }
            
            /// <summary>
            /// Returns true when the cell holds DBNull. Example: if
            /// (!row.Isdate_prevue_occurrenceNull()) d = row.date_prevue_occurrence; avoids the
            /// StrongTypingException that the getter would throw.
            /// </summary>
            public bool Isdate_prevue_occurrenceNull() {
                return this.IsNull(this.tablecrmd_rdv.date_prevue_occurrenceColumn);
            }
            
            /// <summary>
            /// Returns true when email_invitation holds DBNull. For columns without such a helper,
            /// call row.IsNull with the table's column property instead.
            /// </summary>
            public bool Isemail_invitationNull() {
                return this.IsNull(this.tablecrmd_rdv.email_invitationColumn);
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_rdvRowChangeEvent : global::System.EventArgs {
            
            /// <summary>
            /// Set only in the constructor and exposed read-only, same as the complement event
            /// class.
            /// </summary>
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
        public partial class crmd_rdv_participDataTable : global::System.Data.TypedTableBase<crmd_rdv_participRow> {
            
            /// <summary>
            /// Column references in the order InitClass adds them, so ordinal 0 is sync_annule, 1
            /// annule, 2 email, 3 id_env, 4 id_rdv, 5 id_rdv_particip, 6 id_user and 7 reponse. The
            /// order of the accessor properties below does not change these ordinals.
            /// </summary>
            private global::System.Data.DataColumn columnsync_annule;
            
            private global::System.Data.DataColumn columnannule;
            
            private global::System.Data.DataColumn columnemail;
            
            private global::System.Data.DataColumn columnid_env;
            
            private global::System.Data.DataColumn columnid_rdv;
            
            private global::System.Data.DataColumn columnid_rdv_particip;
            
            private global::System.Data.DataColumn columnid_user;
            
            private global::System.Data.DataColumn columnreponse;
            
            /// <summary>
            /// The name "crmd_rdv_particip" must match what the dataset's InitVars looks up, or the
            /// dataset field would be null after a Clone.
            /// </summary>
            public crmd_rdv_participDataTable() {
                this.TableName = "crmd_rdv_particip";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            /// <summary>
            /// Column properties return the cached fields, and the row class indexes cells through
            /// them.
            /// </summary>
            public global::System.Data.DataColumn annuleColumn {
                get {
                    return this.columnannule;
                }
            }
            
            public global::System.Data.DataColumn emailColumn {
                get {
                    return this.columnemail;
                }
            }
            
            public global::System.Data.DataColumn id_envColumn {
                get {
                    return this.columnid_env;
                }
            }
            
            public global::System.Data.DataColumn id_rdvColumn {
                get {
                    return this.columnid_rdv;
                }
            }
            
            public global::System.Data.DataColumn id_rdv_participColumn {
                get {
                    return this.columnid_rdv_particip;
                }
            }
            
            public global::System.Data.DataColumn id_userColumn {
                get {
                    return this.columnid_user;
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
            
            /// <summary>
            /// Same as Rows.Count, which also counts Deleted rows not yet removed by AcceptChanges.
            /// </summary>
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmd_rdv_participRow this[int index] {
                get {
                    return ((crmd_rdv_participRow)(this.Rows[index]));
                }
            }
            
            /// <summary>
            /// Adding checks the primary key on id_rdv_particip, which is enforced because the
            /// dataset sets EnforceConstraints. Example: with a row keyed 5 already present, adding
            /// another row keyed 5 throws ConstraintException, and adding a row whose key was never
            /// set throws NoNullAllowedException.
            /// </summary>
            public void Addcrmd_rdv_participRow(crmd_rdv_participRow row) {
                this.Rows.Add(row);
            }
            
            /// <summary>
            /// The new row is detached and its cells start as DBNull, so id_rdv_particip must be
            /// assigned before Addcrmd_rdv_participRow or the add fails.
            /// </summary>
            public crmd_rdv_participRow Newcrmd_rdv_participRow() {
                return ((crmd_rdv_participRow)(this.NewRow()));
            }
            
            /// <summary>
            /// Works because InitClass marks id_rdv_particip as the primary key. Example: with rows
            /// keyed 3 and 7, FindByid_rdv_particip(7) returns the second row and
            /// FindByid_rdv_particip(5) returns null.
            /// </summary>
            public crmd_rdv_participRow FindByid_rdv_particip(int id_rdv_particip) {
                return ((crmd_rdv_participRow)(this.Rows.Find(new object[] {
                            id_rdv_particip})));
            }
            
            /// <summary>
            /// base.Clone copies the columns and the primary key constraint into a new instance
            /// made by CreateInstance. InitVars then rebinds the eight column fields, so the
            /// constraint is not added a second time.
            /// </summary>
            public override global::System.Data.DataTable Clone() {
                crmd_rdv_participDataTable cln = ((crmd_rdv_participDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            /// <summary>
            /// Lets the base clone logic create this derived type, so the cast in Clone succeeds.
            /// </summary>
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_rdv_participDataTable();
            }
            
            /// <summary>
            /// Rebinds the eight fields by column name; a missing name leaves its field null
            /// instead of throwing.
            /// </summary>
            internal void InitVars() {
                this.columnsync_annule = base.Columns["sync_annule"];
                this.columnannule = base.Columns["annule"];
                this.columnemail = base.Columns["email"];
                this.columnid_env = base.Columns["id_env"];
                this.columnid_rdv = base.Columns["id_rdv"];
                this.columnid_rdv_particip = base.Columns["id_rdv_particip"];
                this.columnid_user = base.Columns["id_user"];
                this.columnreponse = base.Columns["reponse"];
            }
            
            /// <summary>
            /// Types here fix what the row getters can unbox: bool for sync_annule and annule,
            /// string for email, byte for id_env and reponse, int for id_rdv and id_rdv_particip,
            /// and short for id_user. No DataRelation ties id_rdv to the crmd_rdv table, so a
            /// participant row may name an id_rdv that has no matching appointment row.
            /// </summary>
            private void InitClass() {
                this.columnsync_annule = new global::System.Data.DataColumn("sync_annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_annule);
                this.columnannule = new global::System.Data.DataColumn("annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannule);
                this.columnemail = new global::System.Data.DataColumn("email", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnemail);
                this.columnid_env = new global::System.Data.DataColumn("id_env", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
                this.columnid_rdv = new global::System.Data.DataColumn("id_rdv", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_rdv);
                this.columnid_rdv_particip = new global::System.Data.DataColumn("id_rdv_particip", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_rdv_particip);
                this.columnid_user = new global::System.Data.DataColumn("id_user", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user);
                this.columnreponse = new global::System.Data.DataColumn("reponse", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnreponse);
                // The last argument, true, makes this unique constraint the table's primary key,
                // which is what FindByid_rdv_particip searches on.
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnid_rdv_particip}, true));
                // A primary key column already rejects nulls, so this line keeps that rule stated
                // on the column itself as well.
                this.columnid_rdv_particip.AllowDBNull = false;
            }
            
            /// <summary>
            /// NewRow calls this hook, which is how Newcrmd_rdv_participRow gets a typed row.
            /// </summary>
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_rdv_participRow(builder);
            }
            
            /// <summary>
            /// Matches the row type built in NewRowFromBuilder.
            /// </summary>
            protected override global::System.Type GetRowType() {
                return typeof(crmd_rdv_participRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_rdv_participRow : global::System.Data.DataRow {
            
            /// <summary>
            /// Owning table, cast once in the constructor; the properties take their column objects
            /// from it.
            /// </summary>
            private crmd_rdv_participDataTable tablecrmd_rdv_particip;
            
            /// <summary>
            /// The builder has already attached the row to its table, so the cast of this.Table
            /// yields the crmd_rdv_participDataTable that created it.
            /// </summary>
            internal crmd_rdv_participRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_rdv_particip = ((crmd_rdv_participDataTable)(this.Table));
            }
            
            /// <summary>
            /// Unboxes a bool; DBNull throws StrongTypingException, so test with
            /// row.IsNull(table.annuleColumn) when the cell may be empty.
            /// </summary>
            public bool annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_rdv_particip.annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annule\' in table \'crmd_rdv_particip\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv_particip.annuleColumn] = value;
                }
            }
            
            /// <summary>
            /// Casts to string; a DBNull cell throws StrongTypingException, since this class has no
            /// null-check helper for email.
            /// </summary>
            public string email {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_rdv_particip.emailColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'email\' in table \'crmd_rdv_particip\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv_particip.emailColumn] = value;
                }
            }
            
            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_rdv_particip.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmd_rdv_particip\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv_particip.id_envColumn] = value;
                }
            }
            
            /// <summary>
            /// Unboxes an int and throws StrongTypingException on DBNull. The value is not checked
            /// against crmd_rdv when it is set.
            /// </summary>
            public int id_rdv {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_rdv_particip.id_rdvColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_rdv\' in table \'crmd_rdv_particip\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv_particip.id_rdvColumn] = value;
                }
            }
            
            /// <summary>
            /// This key column cannot hold DBNull once the row is in the table, so reading it there
            /// does not hit the DBNull case. Setting it on an attached row to a value another row
            /// already uses throws ConstraintException.
            /// </summary>
            public int id_rdv_particip {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_rdv_particip.id_rdv_participColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_rdv_particip\' in table \'crmd_rdv_particip\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv_particip.id_rdv_participColumn] = value;
                }
            }
            
            /// <summary>
            /// Unboxes a short, matching the column type created in InitClass; DBNull throws
            /// StrongTypingException.
            /// </summary>
            public short id_user {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_rdv_particip.id_userColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user\' in table \'crmd_rdv_particip\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv_particip.id_userColumn] = value;
                }
            }
            
            /// <summary>
            /// Unboxes a byte, so values are limited to 0 through 255; DBNull throws
            /// StrongTypingException.
            /// </summary>
            public byte reponse {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_rdv_particip.reponseColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'reponse\' in table \'crmd_rdv_particip\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_rdv_particip.reponseColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_rdv_participRowChangeEvent : global::System.EventArgs {
            
            /// <summary>
            /// The row and action are fixed at construction and exposed only through read-only
            /// properties.
            /// </summary>
            private crmd_rdv_participRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            /// <summary>
            /// Pairs the changed participant row with the DataRowAction being reported.
            /// </summary>
            public crmd_rdv_participRowChangeEvent(crmd_rdv_participRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            /// <summary>
            /// Returns the same row instance the event was built with, so changes made to it
            /// through this property affect the table.
            /// </summary>
            public crmd_rdv_participRow Row {
                get {
                    return this.eventRow;
                }
            }
            
            /// <summary>
            /// Returns the DataRowAction stored at construction, so a handler can tell an added row
            /// from a changed or deleted one.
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
