#pragma warning disable 1591
// Generated from the parts' uses of dsMotifAbsence0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsMotifAbsence0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsMotifAbsence0 : global::System.Data.DataSet {
        
        private crmp_motif_absenceDataTable tablecrmp_motif_absence;
        
        public dsMotifAbsence0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_motif_absenceDataTable crmp_motif_absence {
            get {
                return this.tablecrmp_motif_absence;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsMotifAbsence0 cln = ((dsMotifAbsence0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmp_motif_absence = ((crmp_motif_absenceDataTable)(base.Tables["crmp_motif_absence"]));
            if ((this.tablecrmp_motif_absence != null)) {
                this.tablecrmp_motif_absence.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsMotifAbsence0";
            this.EnforceConstraints = true;
            this.tablecrmp_motif_absence = new crmp_motif_absenceDataTable();
            base.Tables.Add(this.tablecrmp_motif_absence);
        }
        
        public delegate void crmp_motif_absenceRowChangeEventHandler(object sender, crmp_motif_absenceRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmp_motif_absenceDataTable : global::System.Data.TypedTableBase<crmp_motif_absenceRow> {
            
            private global::System.Data.DataColumn columnannule;
            
            private global::System.Data.DataColumn columnid_env;
            
            private global::System.Data.DataColumn columnid_motif_absence;
            
            private global::System.Data.DataColumn columnlib_motif_absence;
            
            private global::System.Data.DataColumn columnmots_cles_debut;
            
            private global::System.Data.DataColumn columnmots_cles_fin;
            
            private global::System.Data.DataColumn columnmots_cles_milieu;
            
            private global::System.Data.DataColumn columnnum_ordre;
            
            public crmp_motif_absenceDataTable() {
                this.TableName = "crmp_motif_absence";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn annuleColumn {
                get {
                    return this.columnannule;
                }
            }
            
            public global::System.Data.DataColumn id_envColumn {
                get {
                    return this.columnid_env;
                }
            }
            
            public global::System.Data.DataColumn id_motif_absenceColumn {
                get {
                    return this.columnid_motif_absence;
                }
            }
            
            public global::System.Data.DataColumn lib_motif_absenceColumn {
                get {
                    return this.columnlib_motif_absence;
                }
            }
            
            public global::System.Data.DataColumn mots_cles_debutColumn {
                get {
                    return this.columnmots_cles_debut;
                }
            }
            
            public global::System.Data.DataColumn mots_cles_finColumn {
                get {
                    return this.columnmots_cles_fin;
                }
            }
            
            public global::System.Data.DataColumn mots_cles_milieuColumn {
                get {
                    return this.columnmots_cles_milieu;
                }
            }
            
            public global::System.Data.DataColumn num_ordreColumn {
                get {
                    return this.columnnum_ordre;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmp_motif_absenceRow this[int index] {
                get {
                    return ((crmp_motif_absenceRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_motif_absenceRow(crmp_motif_absenceRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_motif_absenceRow Newcrmp_motif_absenceRow() {
                return ((crmp_motif_absenceRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_motif_absenceDataTable cln = ((crmp_motif_absenceDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_motif_absenceDataTable();
            }
            
            internal void InitVars() {
                this.columnannule = base.Columns["annule"];
                this.columnid_env = base.Columns["id_env"];
                this.columnid_motif_absence = base.Columns["id_motif_absence"];
                this.columnlib_motif_absence = base.Columns["lib_motif_absence"];
                this.columnmots_cles_debut = base.Columns["mots_cles_debut"];
                this.columnmots_cles_fin = base.Columns["mots_cles_fin"];
                this.columnmots_cles_milieu = base.Columns["mots_cles_milieu"];
                this.columnnum_ordre = base.Columns["num_ordre"];
            }
            
            private void InitClass() {
                this.columnannule = new global::System.Data.DataColumn("annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannule);
                this.columnid_env = new global::System.Data.DataColumn("id_env", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
                this.columnid_motif_absence = new global::System.Data.DataColumn("id_motif_absence", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_motif_absence);
                this.columnlib_motif_absence = new global::System.Data.DataColumn("lib_motif_absence", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_motif_absence);
                this.columnmots_cles_debut = new global::System.Data.DataColumn("mots_cles_debut", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmots_cles_debut);
                this.columnmots_cles_fin = new global::System.Data.DataColumn("mots_cles_fin", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmots_cles_fin);
                this.columnmots_cles_milieu = new global::System.Data.DataColumn("mots_cles_milieu", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmots_cles_milieu);
                this.columnnum_ordre = new global::System.Data.DataColumn("num_ordre", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnum_ordre);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmp_motif_absenceRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_motif_absenceRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmp_motif_absenceRow : global::System.Data.DataRow {
            
            private crmp_motif_absenceDataTable tablecrmp_motif_absence;
            
            internal crmp_motif_absenceRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_motif_absence = ((crmp_motif_absenceDataTable)(this.Table));
            }
            
            public bool annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmp_motif_absence.annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annule\' in table \'crmp_motif_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_motif_absence.annuleColumn] = value;
                }
            }
            
            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmp_motif_absence.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmp_motif_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_motif_absence.id_envColumn] = value;
                }
            }
            
            public int id_motif_absence {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_motif_absence.id_motif_absenceColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_motif_absence\' in table \'crmp_motif_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_motif_absence.id_motif_absenceColumn] = value;
                }
            }
            
            public string lib_motif_absence {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_motif_absence.lib_motif_absenceColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_motif_absence\' in table \'crmp_motif_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_motif_absence.lib_motif_absenceColumn] = value;
                }
            }
            
            public string mots_cles_debut {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_motif_absence.mots_cles_debutColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'mots_cles_debut\' in table \'crmp_motif_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_motif_absence.mots_cles_debutColumn] = value;
                }
            }
            
            public string mots_cles_fin {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_motif_absence.mots_cles_finColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'mots_cles_fin\' in table \'crmp_motif_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_motif_absence.mots_cles_finColumn] = value;
                }
            }
            
            public string mots_cles_milieu {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_motif_absence.mots_cles_milieuColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'mots_cles_milieu\' in table \'crmp_motif_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_motif_absence.mots_cles_milieuColumn] = value;
                }
            }
            
            public int num_ordre {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_motif_absence.num_ordreColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'num_ordre\' in table \'crmp_motif_absence\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_motif_absence.num_ordreColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmp_motif_absenceRowChangeEvent : global::System.EventArgs {
            
            private crmp_motif_absenceRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmp_motif_absenceRowChangeEvent(crmp_motif_absenceRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmp_motif_absenceRow Row {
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
