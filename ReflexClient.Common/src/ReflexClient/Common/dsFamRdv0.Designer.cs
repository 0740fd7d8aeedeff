#pragma warning disable 1591
// Generated from the parts' uses of dsFamRdv0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsFamRdv0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsFamRdv0 : global::System.Data.DataSet {
        
        private crmp_fam_rdvDataTable tablecrmp_fam_rdv;
        
        public dsFamRdv0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_fam_rdvDataTable crmp_fam_rdv {
            get {
                return this.tablecrmp_fam_rdv;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsFamRdv0 cln = ((dsFamRdv0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmp_fam_rdv = ((crmp_fam_rdvDataTable)(base.Tables["crmp_fam_rdv"]));
            if ((this.tablecrmp_fam_rdv != null)) {
                this.tablecrmp_fam_rdv.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsFamRdv0";
            this.EnforceConstraints = true;
            this.tablecrmp_fam_rdv = new crmp_fam_rdvDataTable();
            base.Tables.Add(this.tablecrmp_fam_rdv);
        }
        
        public delegate void crmp_fam_rdvRowChangeEventHandler(object sender, crmp_fam_rdvRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmp_fam_rdvDataTable : global::System.Data.TypedTableBase<crmp_fam_rdvRow> {
            
            private global::System.Data.DataColumn columnannule;
            
            private global::System.Data.DataColumn columnid_env;
            
            private global::System.Data.DataColumn columnid_fam_rdv;
            
            private global::System.Data.DataColumn columnlib_fam_rdv;
            
            private global::System.Data.DataColumn columnmots_cles_debut;
            
            private global::System.Data.DataColumn columnmots_cles_fin;
            
            private global::System.Data.DataColumn columnmots_cles_milieu;
            
            private global::System.Data.DataColumn columnnum_ordre;
            
            public crmp_fam_rdvDataTable() {
                this.TableName = "crmp_fam_rdv";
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
            
            public global::System.Data.DataColumn id_fam_rdvColumn {
                get {
                    return this.columnid_fam_rdv;
                }
            }
            
            public global::System.Data.DataColumn lib_fam_rdvColumn {
                get {
                    return this.columnlib_fam_rdv;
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
            
            public crmp_fam_rdvRow this[int index] {
                get {
                    return ((crmp_fam_rdvRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_fam_rdvRow(crmp_fam_rdvRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_fam_rdvRow Newcrmp_fam_rdvRow() {
                return ((crmp_fam_rdvRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_fam_rdvDataTable cln = ((crmp_fam_rdvDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_fam_rdvDataTable();
            }
            
            internal void InitVars() {
                this.columnannule = base.Columns["annule"];
                this.columnid_env = base.Columns["id_env"];
                this.columnid_fam_rdv = base.Columns["id_fam_rdv"];
                this.columnlib_fam_rdv = base.Columns["lib_fam_rdv"];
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
                this.columnid_fam_rdv = new global::System.Data.DataColumn("id_fam_rdv", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_fam_rdv);
                this.columnlib_fam_rdv = new global::System.Data.DataColumn("lib_fam_rdv", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_fam_rdv);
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
                return new crmp_fam_rdvRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_fam_rdvRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmp_fam_rdvRow : global::System.Data.DataRow {
            
            private crmp_fam_rdvDataTable tablecrmp_fam_rdv;
            
            internal crmp_fam_rdvRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_fam_rdv = ((crmp_fam_rdvDataTable)(this.Table));
            }
            
            public bool annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmp_fam_rdv.annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annule\' in table \'crmp_fam_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_fam_rdv.annuleColumn] = value;
                }
            }
            
            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmp_fam_rdv.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmp_fam_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_fam_rdv.id_envColumn] = value;
                }
            }
            
            public int id_fam_rdv {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_fam_rdv.id_fam_rdvColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_fam_rdv\' in table \'crmp_fam_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_fam_rdv.id_fam_rdvColumn] = value;
                }
            }
            
            public string lib_fam_rdv {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_fam_rdv.lib_fam_rdvColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_fam_rdv\' in table \'crmp_fam_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_fam_rdv.lib_fam_rdvColumn] = value;
                }
            }
            
            public string mots_cles_debut {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_fam_rdv.mots_cles_debutColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'mots_cles_debut\' in table \'crmp_fam_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_fam_rdv.mots_cles_debutColumn] = value;
                }
            }
            
            public string mots_cles_fin {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_fam_rdv.mots_cles_finColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'mots_cles_fin\' in table \'crmp_fam_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_fam_rdv.mots_cles_finColumn] = value;
                }
            }
            
            public string mots_cles_milieu {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_fam_rdv.mots_cles_milieuColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'mots_cles_milieu\' in table \'crmp_fam_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_fam_rdv.mots_cles_milieuColumn] = value;
                }
            }
            
            public int num_ordre {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_fam_rdv.num_ordreColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'num_ordre\' in table \'crmp_fam_rdv\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_fam_rdv.num_ordreColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmp_fam_rdvRowChangeEvent : global::System.EventArgs {
            
            private crmp_fam_rdvRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmp_fam_rdvRowChangeEvent(crmp_fam_rdvRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmp_fam_rdvRow Row {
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
