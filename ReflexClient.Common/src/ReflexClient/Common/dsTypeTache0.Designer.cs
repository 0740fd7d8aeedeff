#pragma warning disable 1591
// Generated from the parts' uses of dsTypeTache0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsTypeTache0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsTypeTache0 : global::System.Data.DataSet {
        
        private crmp_type_tacheDataTable tablecrmp_type_tache;
        
        public dsTypeTache0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_type_tacheDataTable crmp_type_tache {
            get {
                return this.tablecrmp_type_tache;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsTypeTache0 cln = ((dsTypeTache0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmp_type_tache = ((crmp_type_tacheDataTable)(base.Tables["crmp_type_tache"]));
            if ((this.tablecrmp_type_tache != null)) {
                this.tablecrmp_type_tache.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsTypeTache0";
            this.EnforceConstraints = true;
            this.tablecrmp_type_tache = new crmp_type_tacheDataTable();
            base.Tables.Add(this.tablecrmp_type_tache);
        }
        
        public delegate void crmp_type_tacheRowChangeEventHandler(object sender, crmp_type_tacheRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmp_type_tacheDataTable : global::System.Data.TypedTableBase<crmp_type_tacheRow> {
            
            private global::System.Data.DataColumn columnannule;
            
            private global::System.Data.DataColumn columnid_env;
            
            private global::System.Data.DataColumn columnid_type_tache;
            
            private global::System.Data.DataColumn columnlib_type_tache;
            
            private global::System.Data.DataColumn columnmots_cles_debut;
            
            private global::System.Data.DataColumn columnmots_cles_fin;
            
            private global::System.Data.DataColumn columnmots_cles_milieu;
            
            private global::System.Data.DataColumn columnnum_ordre;
            
            public crmp_type_tacheDataTable() {
                this.TableName = "crmp_type_tache";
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
            
            public global::System.Data.DataColumn id_type_tacheColumn {
                get {
                    return this.columnid_type_tache;
                }
            }
            
            public global::System.Data.DataColumn lib_type_tacheColumn {
                get {
                    return this.columnlib_type_tache;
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
            
            public crmp_type_tacheRow this[int index] {
                get {
                    return ((crmp_type_tacheRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_type_tacheRow(crmp_type_tacheRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_type_tacheRow Newcrmp_type_tacheRow() {
                return ((crmp_type_tacheRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_type_tacheDataTable cln = ((crmp_type_tacheDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_type_tacheDataTable();
            }
            
            internal void InitVars() {
                this.columnannule = base.Columns["annule"];
                this.columnid_env = base.Columns["id_env"];
                this.columnid_type_tache = base.Columns["id_type_tache"];
                this.columnlib_type_tache = base.Columns["lib_type_tache"];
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
                this.columnid_type_tache = new global::System.Data.DataColumn("id_type_tache", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_type_tache);
                this.columnlib_type_tache = new global::System.Data.DataColumn("lib_type_tache", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_type_tache);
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
                return new crmp_type_tacheRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_type_tacheRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmp_type_tacheRow : global::System.Data.DataRow {
            
            private crmp_type_tacheDataTable tablecrmp_type_tache;
            
            internal crmp_type_tacheRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_type_tache = ((crmp_type_tacheDataTable)(this.Table));
            }
            
            public bool annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmp_type_tache.annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annule\' in table \'crmp_type_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_type_tache.annuleColumn] = value;
                }
            }
            
            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmp_type_tache.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmp_type_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_type_tache.id_envColumn] = value;
                }
            }
            
            public int id_type_tache {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_type_tache.id_type_tacheColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_type_tache\' in table \'crmp_type_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_type_tache.id_type_tacheColumn] = value;
                }
            }
            
            public string lib_type_tache {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_type_tache.lib_type_tacheColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_type_tache\' in table \'crmp_type_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_type_tache.lib_type_tacheColumn] = value;
                }
            }
            
            public string mots_cles_debut {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_type_tache.mots_cles_debutColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'mots_cles_debut\' in table \'crmp_type_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_type_tache.mots_cles_debutColumn] = value;
                }
            }
            
            public string mots_cles_fin {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_type_tache.mots_cles_finColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'mots_cles_fin\' in table \'crmp_type_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_type_tache.mots_cles_finColumn] = value;
                }
            }
            
            public string mots_cles_milieu {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_type_tache.mots_cles_milieuColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'mots_cles_milieu\' in table \'crmp_type_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_type_tache.mots_cles_milieuColumn] = value;
                }
            }
            
            public int num_ordre {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_type_tache.num_ordreColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'num_ordre\' in table \'crmp_type_tache\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_type_tache.num_ordreColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmp_type_tacheRowChangeEvent : global::System.EventArgs {
            
            private crmp_type_tacheRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmp_type_tacheRowChangeEvent(crmp_type_tacheRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmp_type_tacheRow Row {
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
