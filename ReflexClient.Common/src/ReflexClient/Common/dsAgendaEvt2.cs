/*
 * Defines part of a strongly typed table of agenda events, keyed by the pair id_table and
 * id_enreg. Handlers for the row-deleting and row-deleted events are held in two delegate fields
 * that the add and remove accessors update without locks. Rows can be added ready-made, or built
 * from thirty values given in column order. Clone and InitVars together keep the cached column
 * fields pointing at the columns of whichever table instance is in use.
 */
namespace ReflexClient.Common
{
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    public partial class dsAgendaEvt2 : global::System.Data.DataSet
    {
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class dtEvenementDataTable : global::System.Data.TypedTableBase<dtEvenementRow>
        {
            /// <summary>
            /// Subscribing and unsubscribing use a compare-and-swap loop instead of a lock, so
            /// concurrent callers on several threads cannot lose each other's handlers.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public event dtEvenementRowChangeEventHandler dtEvenementRowDeleting
            {
                add
                {
                    // The combined delegate is always built from a snapshot, because delegates
                    // cannot be changed in place and each Combine returns a new one.
                    dtEvenementRowChangeEventHandler current = this.dtEvenementRowDeletingHandler;
                    dtEvenementRowChangeEventHandler original;
                    do
                    {
                        original = current;
                        dtEvenementRowChangeEventHandler combined = ((dtEvenementRowChangeEventHandler)(global::System.Delegate.Combine(original, value)));
                        // CompareExchange writes combined only if the field still holds original,
                        // and it returns what it found. If another thread has swapped in a new
                        // list since the snapshot, current differs from original and the loop
                        // retries with that newer list. For example, if thread A reads list L
                        // while thread B stores L+h2, A's swap fails, and A then combines onto
                        // L+h2.
                        current = global::System.Threading.Interlocked.CompareExchange(ref this.dtEvenementRowDeletingHandler, combined, original);
                    }
                    while (current != original);
                }
                // Removal follows the same retry loop. Delegate.Remove returns the list unchanged
                // when value is not in it. It returns null when the last handler is removed, so
                // the field can become null again.
                remove
                {
                    dtEvenementRowChangeEventHandler current = this.dtEvenementRowDeletingHandler;
                    dtEvenementRowChangeEventHandler original;
                    do
                    {
                        original = current;
                        // Remove takes out only the last occurrence of value, so a handler added
                        // twice must be removed twice.
                        dtEvenementRowChangeEventHandler reduced = ((dtEvenementRowChangeEventHandler)(global::System.Delegate.Remove(original, value)));
                        current = global::System.Threading.Interlocked.CompareExchange(ref this.dtEvenementRowDeletingHandler, reduced, original);
                    }
                    while (current != original);
                }
            }

            /// <summary>
            /// The deleted event has its own handler field, separate from the deleting one, so
            /// subscribing to one never subscribes to the other.
            /// </summary>
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public event dtEvenementRowChangeEventHandler dtEvenementRowDeleted
            {
                add
                {
                    dtEvenementRowChangeEventHandler current = this.dtEvenementRowDeletedHandler;
                    dtEvenementRowChangeEventHandler original;
                    do
                    {
                        original = current;
                        dtEvenementRowChangeEventHandler combined = ((dtEvenementRowChangeEventHandler)(global::System.Delegate.Combine(original, value)));
                        current = global::System.Threading.Interlocked.CompareExchange(ref this.dtEvenementRowDeletedHandler, combined, original);
                    }
                    while (current != original);
                }
                remove
                {
                    dtEvenementRowChangeEventHandler current = this.dtEvenementRowDeletedHandler;
                    dtEvenementRowChangeEventHandler original;
                    do
                    {
                        original = current;
                        dtEvenementRowChangeEventHandler reduced = ((dtEvenementRowChangeEventHandler)(global::System.Delegate.Remove(original, value)));
                        current = global::System.Threading.Interlocked.CompareExchange(ref this.dtEvenementRowDeletedHandler, reduced, original);
                    }
                    while (current != original);
                }
            }

            /// <summary>
            /// Adds a row that was already created against this table. Rows.Add throws if the row
            /// already belongs to a table or breaks a constraint.
            /// </summary>
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void AdddtEvenementRow(dtEvenementRow row)
            {
                this.Rows.Add(row);
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public dtEvenementRow AdddtEvenementRow(short id_table, int id_enreg, string titre, string titre_prive, string lib_annexe, System.DateTime date_debut, System.DateTime date_fin, bool journee_entiere, bool confirme, bool annule, bool agenda_annule, string agenda_uid, string agenda_uid_orga, string lieu, string description, short id_user_creation, bool invitation, byte reponse, byte statut, bool occurrence, System.DateTime date_prevue_occurrence, byte id_origine_creation, bool sync_uid_non_trouve, string sync_titre, string sync_lieu, System.DateTime sync_date_debut, System.DateTime sync_date_fin, bool sync_journee_entiere, bool sync_annule, System.DateTime date_modif)
            {
                // NewRow returns a detached row with this table's schema, so its ItemArray below
                // has a slot for each column.
                dtEvenementRow rowdtEvenementRow = ((dtEvenementRow)(this.NewRow()));
                // Values are matched to columns by position alone. This list must stay in the same
                // order as the table's columns, or a value lands in the wrong column or fails to
                // convert; inserting one column shifts every value after it.
                object[] columnValuesArray = new object[] {
                        id_table,
                        id_enreg,
                        titre,
                        titre_prive,
                        lib_annexe,
                        date_debut,
                        date_fin,
                        journee_entiere,
                        confirme,
                        annule,
                        agenda_annule,
                        agenda_uid,
                        agenda_uid_orga,
                        lieu,
                        description,
                        id_user_creation,
                        invitation,
                        reponse,
                        statut,
                        occurrence,
                        date_prevue_occurrence,
                        id_origine_creation,
                        sync_uid_non_trouve,
                        sync_titre,
                        sync_lieu,
                        sync_date_debut,
                        sync_date_fin,
                        sync_journee_entiere,
                        sync_annule,
                        date_modif};
                // Setting ItemArray converts each value to its column's type and throws if one
                // cannot be converted, before the row is added.
                rowdtEvenementRow.ItemArray = columnValuesArray;
                // Constraints on the table are checked here, so a duplicate key makes Add throw
                // and leaves the row detached. The row is returned so the caller can keep editing
                // it.
                this.Rows.Add(rowdtEvenementRow);
                return rowdtEvenementRow;
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public dtEvenementRow FindByid_tableid_enreg(short id_table, int id_enreg)
            {
                // Rows.Find matches the values against the table's primary key columns in key
                // order. For example, (3, 42) finds the row with id_table 3 and id_enreg 42, or
                // returns null when none exists. Find throws if the table has no primary key.
                return ((dtEvenementRow)(this.Rows.Find(new object[] {
                            id_table,
                            id_enreg})));
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public override global::System.Data.DataTable Clone()
            {
                // base.Clone copies the schema but not the rows, and its columns are new objects.
                // Without InitVars, the clone's column fields would not point to its own columns.
                dtEvenementDataTable cln = ((dtEvenementDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance()
            {
                // The base class calls this when cloning or copying. Returning the typed subclass
                // is what makes the cast in Clone succeed.
                return new dtEvenementDataTable();
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal void InitVars()
            {
                // Each column is looked up by name. The indexer returns null for a name the table
                // lacks, so a renamed column leaves its field null instead of throwing here.
                this.columnid_table = base.Columns["id_table"];
                this.columnid_enreg = base.Columns["id_enreg"];
                this.columntitre = base.Columns["titre"];
                this.columntitre_prive = base.Columns["titre_prive"];
                this.columnlib_annexe = base.Columns["lib_annexe"];
                this.columndate_debut = base.Columns["date_debut"];
                this.columndate_fin = base.Columns["date_fin"];
                this.columnjournee_entiere = base.Columns["journee_entiere"];
                this.columnconfirme = base.Columns["confirme"];
                this.columnannule = base.Columns["annule"];
                this.columnagenda_annule = base.Columns["agenda_annule"];
                this.columnagenda_uid = base.Columns["agenda_uid"];
                this.columnagenda_uid_orga = base.Columns["agenda_uid_orga"];
                this.columnlieu = base.Columns["lieu"];
                this.columndescription = base.Columns["description"];
                this.columnid_user_creation = base.Columns["id_user_creation"];
                this.columninvitation = base.Columns["invitation"];
                this.columnreponse = base.Columns["reponse"];
                this.columnstatut = base.Columns["statut"];
                this.columnoccurrence = base.Columns["occurrence"];
                this.columndate_prevue_occurrence = base.Columns["date_prevue_occurrence"];
                this.columnid_origine_creation = base.Columns["id_origine_creation"];
                this.columnsync_uid_non_trouve = base.Columns["sync_uid_non_trouve"];
                this.columnsync_titre = base.Columns["sync_titre"];
                this.columnsync_lieu = base.Columns["sync_lieu"];
                this.columnsync_date_debut = base.Columns["sync_date_debut"];
                this.columnsync_date_fin = base.Columns["sync_date_fin"];
                this.columnsync_journee_entiere = base.Columns["sync_journee_entiere"];
                this.columnsync_annule = base.Columns["sync_annule"];
                this.columndate_modif = base.Columns["date_modif"];
            }
        }
    }
}
