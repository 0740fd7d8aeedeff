#pragma warning disable 1591
// Generated from the parts' uses of dsEtablissement1.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsEtablissement1")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsEtablissement1 : global::System.Data.DataSet {
        
        private crmd_etablissementDataTable tablecrmd_etablissement;
        
        public dsEtablissement1() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_etablissementDataTable crmd_etablissement {
            get {
                return this.tablecrmd_etablissement;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsEtablissement1 cln = ((dsEtablissement1)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmd_etablissement = ((crmd_etablissementDataTable)(base.Tables["crmd_etablissement"]));
            if ((this.tablecrmd_etablissement != null)) {
                this.tablecrmd_etablissement.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsEtablissement1";
            this.EnforceConstraints = true;
            this.tablecrmd_etablissement = new crmd_etablissementDataTable();
            base.Tables.Add(this.tablecrmd_etablissement);
        }
        
        public delegate void crmd_etablissementRowChangeEventHandler(object sender, crmd_etablissementRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_etablissementDataTable : global::System.Data.TypedTableBase<crmd_etablissementRow> {

            private global::System.Data.DataColumn columnid_type_relation;

            public global::System.Data.DataColumn id_type_relationColumn {
                get {
                    return this.columnid_type_relation;
                }
            }
            
            private global::System.Data.DataColumn columnannule;
            
            private global::System.Data.DataColumn columncode_postal;
            
            private global::System.Data.DataColumn columnid_etablissement;
            
            private global::System.Data.DataColumn columnid_type_etablis;
            
            private global::System.Data.DataColumn columnlib_etablis;
            
            private global::System.Data.DataColumn columnlib_sect_geo;
            
            private global::System.Data.DataColumn columnlib_type_etablis;
            
            private global::System.Data.DataColumn columnlib_type_relation;
            
            private global::System.Data.DataColumn columnville;
            
            public crmd_etablissementDataTable() {
                this.TableName = "crmd_etablissement";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn annuleColumn {
                get {
                    return this.columnannule;
                }
            }
            
            public global::System.Data.DataColumn code_postalColumn {
                get {
                    return this.columncode_postal;
                }
            }
            
            public global::System.Data.DataColumn id_etablissementColumn {
                get {
                    return this.columnid_etablissement;
                }
            }
            
            public global::System.Data.DataColumn id_type_etablisColumn {
                get {
                    return this.columnid_type_etablis;
                }
            }
            
            public global::System.Data.DataColumn lib_etablisColumn {
                get {
                    return this.columnlib_etablis;
                }
            }
            
            public global::System.Data.DataColumn lib_sect_geoColumn {
                get {
                    return this.columnlib_sect_geo;
                }
            }
            
            public global::System.Data.DataColumn lib_type_etablisColumn {
                get {
                    return this.columnlib_type_etablis;
                }
            }
            
            public global::System.Data.DataColumn lib_type_relationColumn {
                get {
                    return this.columnlib_type_relation;
                }
            }
            
            public global::System.Data.DataColumn villeColumn {
                get {
                    return this.columnville;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmd_etablissementRow this[int index] {
                get {
                    return ((crmd_etablissementRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_etablissementRow(crmd_etablissementRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_etablissementRow Newcrmd_etablissementRow() {
                return ((crmd_etablissementRow)(this.NewRow()));
            }
            
            public crmd_etablissementRow FindByid_etablissement(int id_etablissement) {
                return ((crmd_etablissementRow)(this.Rows.Find(new object[] {
                            id_etablissement})));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_etablissementDataTable cln = ((crmd_etablissementDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_etablissementDataTable();
            }
            
            internal void InitVars() {
                this.columnannule = base.Columns["annule"];
                this.columncode_postal = base.Columns["code_postal"];
                this.columnid_etablissement = base.Columns["id_etablissement"];
                this.columnid_type_etablis = base.Columns["id_type_etablis"];
                this.columnlib_etablis = base.Columns["lib_etablis"];
                this.columnlib_sect_geo = base.Columns["lib_sect_geo"];
                this.columnlib_type_etablis = base.Columns["lib_type_etablis"];
                this.columnlib_type_relation = base.Columns["lib_type_relation"];
                this.columnville = base.Columns["ville"];
                this.columnid_type_relation = base.Columns["id_type_relation"];
            }
            
            private void InitClass() {
                this.columnannule = new global::System.Data.DataColumn("annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannule);
                this.columncode_postal = new global::System.Data.DataColumn("code_postal", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncode_postal);
                this.columnid_etablissement = new global::System.Data.DataColumn("id_etablissement", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_etablissement);
                this.columnid_type_etablis = new global::System.Data.DataColumn("id_type_etablis", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_type_etablis);
                this.columnlib_etablis = new global::System.Data.DataColumn("lib_etablis", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_etablis);
                this.columnlib_sect_geo = new global::System.Data.DataColumn("lib_sect_geo", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_sect_geo);
                this.columnlib_type_etablis = new global::System.Data.DataColumn("lib_type_etablis", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_type_etablis);
                this.columnlib_type_relation = new global::System.Data.DataColumn("lib_type_relation", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_type_relation);
                this.columnville = new global::System.Data.DataColumn("ville", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnville);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnid_etablissement}, true));
                this.columnid_etablissement.AllowDBNull = false;
                this.columnid_type_relation = new global::System.Data.DataColumn("id_type_relation", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_type_relation);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_etablissementRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmd_etablissementRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_etablissementRow : global::System.Data.DataRow {

            public byte id_type_relation {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_etablissement.id_type_relationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_type_relation\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.id_type_relationColumn] = value;
                }
            }
            
            private crmd_etablissementDataTable tablecrmd_etablissement;
            
            internal crmd_etablissementRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_etablissement = ((crmd_etablissementDataTable)(this.Table));
            }
            
            public bool annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_etablissement.annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annule\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.annuleColumn] = value;
                }
            }
            
            public string code_postal {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.code_postalColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'code_postal\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.code_postalColumn] = value;
                }
            }
            
            public int id_etablissement {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_etablissement.id_etablissementColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_etablissement\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.id_etablissementColumn] = value;
                }
            }
            
            public byte id_type_etablis {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_etablissement.id_type_etablisColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_type_etablis\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.id_type_etablisColumn] = value;
                }
            }
            
            public string lib_etablis {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.lib_etablisColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_etablis\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.lib_etablisColumn] = value;
                }
            }
            
            public string lib_sect_geo {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.lib_sect_geoColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_sect_geo\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.lib_sect_geoColumn] = value;
                }
            }
            
            public string lib_type_etablis {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.lib_type_etablisColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_type_etablis\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.lib_type_etablisColumn] = value;
                }
            }
            
            public string lib_type_relation {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.lib_type_relationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_type_relation\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.lib_type_relationColumn] = value;
                }
            }
            
            public string ville {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.villeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ville\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.villeColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_etablissementRowChangeEvent : global::System.EventArgs {
            
            private crmd_etablissementRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_etablissementRowChangeEvent(crmd_etablissementRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_etablissementRow Row {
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
