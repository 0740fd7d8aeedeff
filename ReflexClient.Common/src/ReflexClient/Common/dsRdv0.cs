/*
 * Defines the column schema of the crmd_rdv table inside the dsRdv0 typed data set and adapts the
 * table's generic row hooks to its typed row class. InitClass builds all thirty-nine columns with
 * their types, key and limits, while InitVars only points the same column fields at columns
 * already in the collection, so it suits a table whose schema exists before the fields are set.
 * NewRowFromBuilder makes every row of this table a crmd_rdvRow, which is why Newcrmd_rdvRow and
 * the three event overrides can cast rows without a type check. Each event override runs the base
 * DataTable event first and then the matching typed handler, if one is attached.
 */
namespace ReflexClient.Common {
    
    
    public partial class dsRdv0 : global::System.Data.DataSet {
        public partial class crmd_rdvDataTable : global::System.Data.TypedTableBase<crmd_rdvRow> {

            /// <summary>
            /// Rebinds each column field to the column of the same position in the existing Columns
            /// collection, without creating or adding anything, so the typed accessors work on a
            /// table whose columns were built elsewhere.
            /// </summary>
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal void InitVars() {
                // Each field is read from the collection by lookup, so a column absent from the
                // collection leaves its field without a usable column; the field list here must
                // match the columns added in InitClass.
                this.columnid_rdv = base.Columns[k.dai("", 58285)];
                this.columnid_env = base.Columns[k.dai("", 60773)];
                this.columnannule = base.Columns[k.dai("", 60761)];
                this.columnconfirme = base.Columns[k.dai("", 63436)];
                this.columnid_fam_rdv = base.Columns[k.dai("", 62125)];
                this.columnid_societe = base.Columns[k.dai("", 62592)];
                this.columndate_debut = base.Columns[k.dai("", 62179)];
                this.columndate_fin = base.Columns[k.dai("", 60021)];
                this.columnjournee_entiere = base.Columns[k.dai("", 59115)];
                this.columntimezone = base.Columns[k.dai("", 61200)];
                this.columntitre = base.Columns[k.dai("", 57816)];
                this.columnlieu = base.Columns[k.dai("", 62043)];
                this.columndescription = base.Columns[k.dai("", 61684)];
                this.columnagenda_uid = base.Columns[k.dai("", 59429)];
                this.columnagenda_uid_orga = base.Columns[k.dai("", 60689)];
                this.columnagenda_a_synchroniser = base.Columns[k.dai("", 59934)];
                this.columnagenda_annule = base.Columns[k.dai("", 57597)];
                this.columnsync_uid_non_trouve = base.Columns[k.dai("", 61405)];
                this.columnsync_annule = base.Columns[k.dai("", 61572)];
                this.columnsync_date_debut = base.Columns[k.dai("", 59670)];
                this.columnsync_date_fin = base.Columns[k.dai("", 59372)];
                this.columnsync_titre = base.Columns[k.dai("", 59900)];
                this.columnsync_lieu = base.Columns[k.dai("", 63097)];
                this.columnid_user_creation = base.Columns[k.dai("", 62345)];
                this.columnid_user_modif = base.Columns[k.dai("", 61363)];
                this.columndate_creation = base.Columns[k.dai("", 59417)];
                this.columndate_modif = base.Columns[k.dai("", 58591)];
                this.columndate_consultation = base.Columns[k.dai("", 61403)];
                this.columnsync_journee_entiere = base.Columns[k.dai("", 59301)];
                this.columnnote = base.Columns[k.dai("", 58161)];
                this.columnid_opport = base.Columns[k.dai("", 60623)];
                this.columnid_user_agenda = base.Columns[k.dai("", 63067)];
                this.columnid_origine_creation = base.Columns[k.dai("", 62836)];
                this.columnemail_invitation = base.Columns[k.dai("", 62832)];
                this.columnid_user_organisateur = base.Columns[k.dai("", 57913)];
                this.columninvitation = base.Columns[k.dai("", 59324)];
                this.columnreponse = base.Columns[k.dai("", 62915)];
                this.columnoccurrence = base.Columns[k.dai("", 60912)];
                this.columndate_prevue_occurrence = base.Columns[k.dai("", 63288)];
            }
            
            /// <summary>
            /// Builds the whole schema in three steps: create and add every column, then declare
            /// the key constraint, then set nullability and length limits; the constraint must come
            /// after the columns because it can only refer to a column already in this table.
            /// </summary>
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            private void InitClass() {
                // The first constructor argument is the column name, the second the stored type;
                // MappingType.Element makes each column an element when the data set is written as
                // XML.
                this.columnid_rdv = new global::System.Data.DataColumn(k.dai("", 62617), typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_rdv);
                // id_env, id_origine_creation and reponse are stored as byte, so only values 0 to
                // 255 fit; a larger number assigned to them fails the conversion.
                this.columnid_env = new global::System.Data.DataColumn(k.dai("", 59510), typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
                this.columnannule = new global::System.Data.DataColumn(k.dai("", 58504), typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannule);
                this.columnconfirme = new global::System.Data.DataColumn(k.dai("", 63046), typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnconfirme);
                this.columnid_fam_rdv = new global::System.Data.DataColumn(k.dai("", 61835), typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_fam_rdv);
                this.columnid_societe = new global::System.Data.DataColumn(k.dai("", 63297), typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_societe);
                // date_debut and date_fin are plain DateTime columns with no time zone attached;
                // the time zone is held as text in the timezone column.
                this.columndate_debut = new global::System.Data.DataColumn(k.dai("", 59169), typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_debut);
                this.columndate_fin = new global::System.Data.DataColumn(k.dai("", 60286), typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_fin);
                this.columnjournee_entiere = new global::System.Data.DataColumn(k.dai("", 63473), typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnjournee_entiere);
                this.columntimezone = new global::System.Data.DataColumn(k.dai("", 58959), typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columntimezone);
                this.columntitre = new global::System.Data.DataColumn(k.dai("", 63723), typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columntitre);
                this.columnlieu = new global::System.Data.DataColumn(k.dai("", 57414), typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlieu);
                this.columndescription = new global::System.Data.DataColumn(k.dai("", 62238), typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndescription);
                this.columnagenda_uid = new global::System.Data.DataColumn(k.dai("", 63063), typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnagenda_uid);
                this.columnagenda_uid_orga = new global::System.Data.DataColumn(k.dai("", 63134), typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnagenda_uid_orga);
                this.columnagenda_a_synchroniser = new global::System.Data.DataColumn(k.dai("", 62582), typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnagenda_a_synchroniser);
                this.columnagenda_annule = new global::System.Data.DataColumn(k.dai("", 58424), typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnagenda_annule);
                this.columnsync_uid_non_trouve = new global::System.Data.DataColumn(k.dai("", 60355), typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_uid_non_trouve);
                this.columnsync_annule = new global::System.Data.DataColumn(k.dai("", 61116), typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_annule);
                this.columnsync_date_debut = new global::System.Data.DataColumn(k.dai("", 62337), typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_date_debut);
                this.columnsync_date_fin = new global::System.Data.DataColumn(k.dai("", 62353), typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_date_fin);
                this.columnsync_titre = new global::System.Data.DataColumn(k.dai("", 62938), typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_titre);
                this.columnsync_lieu = new global::System.Data.DataColumn(k.dai("", 63238), typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_lieu);
                // The user id columns use short, so they hold values from -32768 to 32767, unlike
                // id_rdv, id_fam_rdv, id_societe and id_opport, which use int.
                this.columnid_user_creation = new global::System.Data.DataColumn(k.dai("", 61543), typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_creation);
                this.columnid_user_modif = new global::System.Data.DataColumn(k.dai("", 61156), typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_modif);
                this.columndate_creation = new global::System.Data.DataColumn(k.dai("", 61675), typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_creation);
                this.columndate_modif = new global::System.Data.DataColumn(k.dai("", 61809), typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_modif);
                this.columndate_consultation = new global::System.Data.DataColumn(k.dai("", 59830), typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_consultation);
                this.columnsync_journee_entiere = new global::System.Data.DataColumn(k.dai("", 63264), typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_journee_entiere);
                this.columnnote = new global::System.Data.DataColumn(k.dai("", 63535), typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnote);
                this.columnid_opport = new global::System.Data.DataColumn(k.dai("", 60138), typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_opport);
                this.columnid_user_agenda = new global::System.Data.DataColumn(k.dai("", 62420), typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_agenda);
                this.columnid_origine_creation = new global::System.Data.DataColumn(k.dai("", 57578), typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_origine_creation);
                this.columnemail_invitation = new global::System.Data.DataColumn(k.dai("", 57731), typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnemail_invitation);
                this.columnid_user_organisateur = new global::System.Data.DataColumn(k.dai("", 60542), typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_organisateur);
                this.columninvitation = new global::System.Data.DataColumn(k.dai("", 60627), typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columninvitation);
                this.columnreponse = new global::System.Data.DataColumn(k.dai("", 57407), typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnreponse);
                this.columnoccurrence = new global::System.Data.DataColumn(k.dai("", 60277), typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnoccurrence);
                // date_prevue_occurrence is the last column and, unlike occurrence before it, gets
                // no non-null rule below, so it may stay DBNull.
                this.columndate_prevue_occurrence = new global::System.Data.DataColumn(k.dai("", 59445), typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_prevue_occurrence);
                // The last argument true makes this unique constraint the table's primary key on
                // id_rdv, so rows can be found by id_rdv and two rows with the same id_rdv are
                // refused when added.
                this.Constraints.Add(new global::System.Data.UniqueConstraint(k.dai("", 61347), new global::System.Data.DataColumn[] {
                                this.columnid_rdv}, true));
                // A primary key column must not be null; together with the unique flag this means
                // every row needs its own id_rdv before it can join the table.
                this.columnid_rdv.AllowDBNull = false;
                this.columnid_rdv.Unique = true;
                this.columnid_env.AllowDBNull = false;
                this.columnannule.AllowDBNull = false;
                this.columnconfirme.AllowDBNull = false;
                this.columnid_fam_rdv.AllowDBNull = false;
                this.columnid_societe.AllowDBNull = false;
                this.columndate_debut.AllowDBNull = false;
                this.columndate_fin.AllowDBNull = false;
                this.columnjournee_entiere.AllowDBNull = false;
                // Non-null columns without a default start as DBNull in a new row, so a row must
                // have each of them set before it is added, or the add fails.
                this.columntimezone.AllowDBNull = false;
                // MaxLength makes the column reject longer strings on assignment; for example a
                // 51-character timezone or a 201-character titre is refused, while description and
                // note get no limit here.
                this.columntimezone.MaxLength = 50;
                this.columntitre.AllowDBNull = false;
                this.columntitre.MaxLength = 200;
                this.columnlieu.AllowDBNull = false;
                this.columnlieu.MaxLength = 200;
                this.columndescription.AllowDBNull = false;
                this.columnagenda_uid.AllowDBNull = false;
                // agenda_uid is the only column given a default value, so a new row meets its
                // non-null rule even when the caller never sets it; agenda_uid_orga has no default
                // and must be set explicitly.
                this.columnagenda_uid.DefaultValue = "";
                this.columnagenda_uid.MaxLength = 2000;
                this.columnagenda_uid_orga.AllowDBNull = false;
                this.columnagenda_uid_orga.MaxLength = 2000;
                this.columnagenda_a_synchroniser.AllowDBNull = false;
                this.columnagenda_annule.AllowDBNull = false;
                this.columnsync_uid_non_trouve.AllowDBNull = false;
                this.columnsync_annule.AllowDBNull = false;
                // The sync_ date, titre and lieu columns, email_invitation and
                // date_prevue_occurrence are the only columns left nullable; the sync_ string
                // columns still carry the same 200-character limit as titre and lieu.
                this.columnsync_titre.MaxLength = 200;
                this.columnsync_lieu.MaxLength = 200;
                this.columnid_user_creation.AllowDBNull = false;
                this.columnid_user_modif.AllowDBNull = false;
                this.columndate_creation.AllowDBNull = false;
                this.columndate_modif.AllowDBNull = false;
                this.columndate_consultation.AllowDBNull = false;
                this.columnsync_journee_entiere.AllowDBNull = false;
                this.columnnote.AllowDBNull = false;
                this.columnid_opport.AllowDBNull = false;
                this.columnid_user_agenda.AllowDBNull = false;
                this.columnid_origine_creation.AllowDBNull = false;
                // email_invitation is limited to 100 characters but may be null, so rows without
                // an invitation address need no value here.
                this.columnemail_invitation.MaxLength = 100;
                this.columnid_user_organisateur.AllowDBNull = false;
                this.columninvitation.AllowDBNull = false;
                this.columnreponse.AllowDBNull = false;
                this.columnoccurrence.AllowDBNull = false;
            }
            
            /// <summary>
            /// Returns a new detached row carrying this table's schema; it is not part of Rows
            /// until it is added, and the non-null columns must be filled first.
            /// </summary>
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public crmd_rdvRow Newcrmd_rdvRow() {
                // The cast holds because NewRow builds its row through NewRowFromBuilder below,
                // which always returns a crmd_rdvRow.
                return ((crmd_rdvRow)(this.NewRow()));
            }
            
            /// <summary>
            /// The base table calls this whenever it needs a row object, including for NewRow and
            /// for rows loaded into the table, so every row of this table has the typed class.
            /// </summary>
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_rdvRow(builder);
            }
            
            /// <summary>
            /// Tells the base table which row class its rows use; it must name the same class that
            /// NewRowFromBuilder creates.
            /// </summary>
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(crmd_rdvRow);
            }
            
            /// <summary>
            /// Runs after a row change has been applied, with e.Action telling whether the row was
            /// added, changed, committed or otherwise affected.
            /// </summary>
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                // The base call comes first so the standard RowChanged event is raised before the
                // typed handler sees the same change.
                base.OnRowChanged(e);
                // The null check skips the typed event when no handler is attached; the row is
                // cast to crmd_rdvRow and wrapped with the original action.
                if ((this.crmd_rdvRowChangedHandler != null)) {
                    this.crmd_rdvRowChangedHandler(this, new crmd_rdvRowChangeEvent(((crmd_rdvRow)(e.Row)), e.Action));
                }
            }
            
            /// <summary>
            /// Runs before a change is applied, so a handler here sees the row while the change can
            /// still be stopped by an exception.
            /// </summary>
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                // As in OnRowChanged, the base RowChanging event fires first and the typed handler
                // second.
                base.OnRowChanging(e);
                if ((this.crmd_rdvRowChangingHandler != null)) {
                    this.crmd_rdvRowChangingHandler(this, new crmd_rdvRowChangeEvent(((crmd_rdvRow)(e.Row)), e.Action));
                }
            }
            
            /// <summary>
            /// Runs after a row has been marked deleted, so a handler gets a row whose current
            /// values can no longer be read in the usual way.
            /// </summary>
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                // The base RowDeleted event is raised before the typed handler, which again only
                // runs when one is attached.
                base.OnRowDeleted(e);
                if ((this.crmd_rdvRowDeletedHandler != null)) {
                    this.crmd_rdvRowDeletedHandler(this, new crmd_rdvRowChangeEvent(((crmd_rdvRow)(e.Row)), e.Action));
                }
            }
        }
    }
}
