#pragma warning disable 1591
// Generated from the parts' uses of dsProfil1.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsProfil1")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsProfil1 : global::System.Data.DataSet {
        
        private crmp_profilDataTable tablecrmp_profil;
        
        private crmp_profil_champDataTable tablecrmp_profil_champ;
        
        private crmp_profil_regisDataTable tablecrmp_profil_regis;
        
        private data_ChampDataTable tabledata_Champ;
        
        private data_TableDataTable tabledata_Table;
        
        private data_Type_RelationDataTable tabledata_Type_Relation;
        
        public dsProfil1() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_profilDataTable crmp_profil {
            get {
                return this.tablecrmp_profil;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_profil_champDataTable crmp_profil_champ {
            get {
                return this.tablecrmp_profil_champ;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_profil_regisDataTable crmp_profil_regis {
            get {
                return this.tablecrmp_profil_regis;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public data_ChampDataTable data_Champ {
            get {
                return this.tabledata_Champ;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public data_TableDataTable data_Table {
            get {
                return this.tabledata_Table;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public data_Type_RelationDataTable data_Type_Relation {
            get {
                return this.tabledata_Type_Relation;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsProfil1 cln = ((dsProfil1)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmp_profil = ((crmp_profilDataTable)(base.Tables["crmp_profil"]));
            if ((this.tablecrmp_profil != null)) {
                this.tablecrmp_profil.InitVars();
            }
            this.tablecrmp_profil_champ = ((crmp_profil_champDataTable)(base.Tables["crmp_profil_champ"]));
            if ((this.tablecrmp_profil_champ != null)) {
                this.tablecrmp_profil_champ.InitVars();
            }
            this.tablecrmp_profil_regis = ((crmp_profil_regisDataTable)(base.Tables["crmp_profil_regis"]));
            if ((this.tablecrmp_profil_regis != null)) {
                this.tablecrmp_profil_regis.InitVars();
            }
            this.tabledata_Champ = ((data_ChampDataTable)(base.Tables["data_Champ"]));
            if ((this.tabledata_Champ != null)) {
                this.tabledata_Champ.InitVars();
            }
            this.tabledata_Table = ((data_TableDataTable)(base.Tables["data_Table"]));
            if ((this.tabledata_Table != null)) {
                this.tabledata_Table.InitVars();
            }
            this.tabledata_Type_Relation = ((data_Type_RelationDataTable)(base.Tables["data_Type_Relation"]));
            if ((this.tabledata_Type_Relation != null)) {
                this.tabledata_Type_Relation.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsProfil1";
            this.EnforceConstraints = true;
            this.tablecrmp_profil = new crmp_profilDataTable();
            base.Tables.Add(this.tablecrmp_profil);
            this.tablecrmp_profil_champ = new crmp_profil_champDataTable();
            base.Tables.Add(this.tablecrmp_profil_champ);
            this.tablecrmp_profil_regis = new crmp_profil_regisDataTable();
            base.Tables.Add(this.tablecrmp_profil_regis);
            this.tabledata_Champ = new data_ChampDataTable();
            base.Tables.Add(this.tabledata_Champ);
            this.tabledata_Table = new data_TableDataTable();
            base.Tables.Add(this.tabledata_Table);
            this.tabledata_Type_Relation = new data_Type_RelationDataTable();
            base.Tables.Add(this.tabledata_Type_Relation);
            this.Relations.Add(new global::System.Data.DataRelation("crmp_profil_crmp_profil_champ", new global::System.Data.DataColumn[] {
                        this.tablecrmp_profil.id_profilColumn}, new global::System.Data.DataColumn[] {
                        this.tablecrmp_profil_champ.id_profilColumn}, false));
            this.Relations.Add(new global::System.Data.DataRelation("crmp_profil_crmp_profil_regis", new global::System.Data.DataColumn[] {
                        this.tablecrmp_profil.id_profilColumn}, new global::System.Data.DataColumn[] {
                        this.tablecrmp_profil_regis.id_profilColumn}, false));
        }
        
        public delegate void crmp_profilRowChangeEventHandler(object sender, crmp_profilRowChangeEvent e);
        
        public delegate void crmp_profil_champRowChangeEventHandler(object sender, crmp_profil_champRowChangeEvent e);
        
        public delegate void crmp_profil_regisRowChangeEventHandler(object sender, crmp_profil_regisRowChangeEvent e);
        
        public delegate void data_ChampRowChangeEventHandler(object sender, data_ChampRowChangeEvent e);
        
        public delegate void data_TableRowChangeEventHandler(object sender, data_TableRowChangeEvent e);
        
        public delegate void data_Type_RelationRowChangeEventHandler(object sender, data_Type_RelationRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmp_profilDataTable : global::System.Data.TypedTableBase<crmp_profilRow> {
            
            private global::System.Data.DataColumn columnactif;
            
            private global::System.Data.DataColumn columnid_profil;
            
            private global::System.Data.DataColumn columnlib_profil;
            
            public crmp_profilDataTable() {
                this.TableName = "crmp_profil";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn actifColumn {
                get {
                    return this.columnactif;
                }
            }
            
            public global::System.Data.DataColumn id_profilColumn {
                get {
                    return this.columnid_profil;
                }
            }
            
            public global::System.Data.DataColumn lib_profilColumn {
                get {
                    return this.columnlib_profil;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmp_profilRow this[int index] {
                get {
                    return ((crmp_profilRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_profilRow(crmp_profilRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_profilRow Newcrmp_profilRow() {
                return ((crmp_profilRow)(this.NewRow()));
            }
            
            public crmp_profilRow FindByid_profil(int id_profil) {
                return ((crmp_profilRow)(this.Rows.Find(new object[] {
                            id_profil})));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_profilDataTable cln = ((crmp_profilDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_profilDataTable();
            }
            
            internal void InitVars() {
                this.columnactif = base.Columns["actif"];
                this.columnid_profil = base.Columns["id_profil"];
                this.columnlib_profil = base.Columns["lib_profil"];
            }
            
            private void InitClass() {
                this.columnactif = new global::System.Data.DataColumn("actif", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnactif);
                this.columnid_profil = new global::System.Data.DataColumn("id_profil", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_profil);
                this.columnlib_profil = new global::System.Data.DataColumn("lib_profil", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_profil);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnid_profil}, true));
                this.columnid_profil.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmp_profilRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_profilRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmp_profilRow : global::System.Data.DataRow {
            
            private crmp_profilDataTable tablecrmp_profil;
            
            internal crmp_profilRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_profil = ((crmp_profilDataTable)(this.Table));
            }
            
            public bool actif {
                get {
                    try {
                        return ((bool)(this[this.tablecrmp_profil.actifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'actif\' in table \'crmp_profil\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_profil.actifColumn] = value;
                }
            }
            
            public int id_profil {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_profil.id_profilColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_profil\' in table \'crmp_profil\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_profil.id_profilColumn] = value;
                }
            }
            
            public string lib_profil {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_profil.lib_profilColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_profil\' in table \'crmp_profil\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_profil.lib_profilColumn] = value;
                }
            }
            
            public crmp_profil_champRow[] Getcrmp_profil_champRows() {
                return ((crmp_profil_champRow[])(base.GetChildRows(this.Table.ChildRelations["crmp_profil_crmp_profil_champ"])));
            }
            
            public crmp_profil_regisRow[] Getcrmp_profil_regisRows() {
                return ((crmp_profil_regisRow[])(base.GetChildRows(this.Table.ChildRelations["crmp_profil_crmp_profil_regis"])));
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmp_profilRowChangeEvent : global::System.EventArgs {
            
            private crmp_profilRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmp_profilRowChangeEvent(crmp_profilRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmp_profilRow Row {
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
        public partial class crmp_profil_champDataTable : global::System.Data.TypedTableBase<crmp_profil_champRow> {
            
            private global::System.Data.DataColumn columnInvisible;
            
            private global::System.Data.DataColumn columnhabilitation;
            
            private global::System.Data.DataColumn columnid_profil;
            
            private global::System.Data.DataColumn columnid_profil_champ;
            
            private global::System.Data.DataColumn columnid_table;
            
            private global::System.Data.DataColumn columnid_type_relation;
            
            private global::System.Data.DataColumn columnnum_champ;
            
            public crmp_profil_champDataTable() {
                this.TableName = "crmp_profil_champ";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn InvisibleColumn {
                get {
                    return this.columnInvisible;
                }
            }
            
            public global::System.Data.DataColumn habilitationColumn {
                get {
                    return this.columnhabilitation;
                }
            }
            
            public global::System.Data.DataColumn id_profilColumn {
                get {
                    return this.columnid_profil;
                }
            }
            
            public global::System.Data.DataColumn id_profil_champColumn {
                get {
                    return this.columnid_profil_champ;
                }
            }
            
            public global::System.Data.DataColumn id_tableColumn {
                get {
                    return this.columnid_table;
                }
            }
            
            public global::System.Data.DataColumn id_type_relationColumn {
                get {
                    return this.columnid_type_relation;
                }
            }
            
            public global::System.Data.DataColumn num_champColumn {
                get {
                    return this.columnnum_champ;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmp_profil_champRow this[int index] {
                get {
                    return ((crmp_profil_champRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_profil_champRow(crmp_profil_champRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_profil_champRow Newcrmp_profil_champRow() {
                return ((crmp_profil_champRow)(this.NewRow()));
            }
            
            public crmp_profil_champRow FindByid_profil_champ(int id_profil_champ) {
                return ((crmp_profil_champRow)(this.Rows.Find(new object[] {
                            id_profil_champ})));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_profil_champDataTable cln = ((crmp_profil_champDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_profil_champDataTable();
            }
            
            internal void InitVars() {
                this.columnInvisible = base.Columns["Invisible"];
                this.columnhabilitation = base.Columns["habilitation"];
                this.columnid_profil = base.Columns["id_profil"];
                this.columnid_profil_champ = base.Columns["id_profil_champ"];
                this.columnid_table = base.Columns["id_table"];
                this.columnid_type_relation = base.Columns["id_type_relation"];
                this.columnnum_champ = base.Columns["num_champ"];
            }
            
            private void InitClass() {
                this.columnInvisible = new global::System.Data.DataColumn("Invisible", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnInvisible);
                this.columnhabilitation = new global::System.Data.DataColumn("habilitation", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnhabilitation);
                this.columnid_profil = new global::System.Data.DataColumn("id_profil", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_profil);
                this.columnid_profil_champ = new global::System.Data.DataColumn("id_profil_champ", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_profil_champ);
                this.columnid_table = new global::System.Data.DataColumn("id_table", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_table);
                this.columnid_type_relation = new global::System.Data.DataColumn("id_type_relation", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_type_relation);
                this.columnnum_champ = new global::System.Data.DataColumn("num_champ", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnum_champ);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnid_profil_champ}, true));
                this.columnid_profil_champ.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmp_profil_champRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_profil_champRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmp_profil_champRow : global::System.Data.DataRow {
            
            private crmp_profil_champDataTable tablecrmp_profil_champ;
            
            internal crmp_profil_champRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_profil_champ = ((crmp_profil_champDataTable)(this.Table));
            }
            
            public bool Invisible {
                get {
                    try {
                        return ((bool)(this[this.tablecrmp_profil_champ.InvisibleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Invisible\' in table \'crmp_profil_champ\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_profil_champ.InvisibleColumn] = value;
                }
            }
            
            public byte habilitation {
                get {
                    try {
                        return ((byte)(this[this.tablecrmp_profil_champ.habilitationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'habilitation\' in table \'crmp_profil_champ\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_profil_champ.habilitationColumn] = value;
                }
            }
            
            public int id_profil {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_profil_champ.id_profilColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_profil\' in table \'crmp_profil_champ\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_profil_champ.id_profilColumn] = value;
                }
            }
            
            public int id_profil_champ {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_profil_champ.id_profil_champColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_profil_champ\' in table \'crmp_profil_champ\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_profil_champ.id_profil_champColumn] = value;
                }
            }
            
            public short id_table {
                get {
                    try {
                        return ((short)(this[this.tablecrmp_profil_champ.id_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_table\' in table \'crmp_profil_champ\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_profil_champ.id_tableColumn] = value;
                }
            }
            
            public byte id_type_relation {
                get {
                    try {
                        return ((byte)(this[this.tablecrmp_profil_champ.id_type_relationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_type_relation\' in table \'crmp_profil_champ\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_profil_champ.id_type_relationColumn] = value;
                }
            }
            
            public int num_champ {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_profil_champ.num_champColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'num_champ\' in table \'crmp_profil_champ\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_profil_champ.num_champColumn] = value;
                }
            }
            
            public crmp_profilRow crmp_profilRow {
                get {
                    return ((crmp_profilRow)(this.GetParentRow(this.Table.ParentRelations["crmp_profil_crmp_profil_champ"])));
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmp_profil_champRowChangeEvent : global::System.EventArgs {
            
            private crmp_profil_champRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmp_profil_champRowChangeEvent(crmp_profil_champRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmp_profil_champRow Row {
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
        public partial class crmp_profil_regisDataTable : global::System.Data.TypedTableBase<crmp_profil_regisRow> {
            
            private global::System.Data.DataColumn columncle;
            
            private global::System.Data.DataColumn columnid_profil;
            
            private global::System.Data.DataColumn columnid_profil_regis;
            
            private global::System.Data.DataColumn columnvaleur;
            
            public crmp_profil_regisDataTable() {
                this.TableName = "crmp_profil_regis";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn cleColumn {
                get {
                    return this.columncle;
                }
            }
            
            public global::System.Data.DataColumn id_profilColumn {
                get {
                    return this.columnid_profil;
                }
            }
            
            public global::System.Data.DataColumn id_profil_regisColumn {
                get {
                    return this.columnid_profil_regis;
                }
            }
            
            public global::System.Data.DataColumn valeurColumn {
                get {
                    return this.columnvaleur;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmp_profil_regisRow this[int index] {
                get {
                    return ((crmp_profil_regisRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_profil_regisRow(crmp_profil_regisRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_profil_regisRow Newcrmp_profil_regisRow() {
                return ((crmp_profil_regisRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_profil_regisDataTable cln = ((crmp_profil_regisDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_profil_regisDataTable();
            }
            
            internal void InitVars() {
                this.columncle = base.Columns["cle"];
                this.columnid_profil = base.Columns["id_profil"];
                this.columnid_profil_regis = base.Columns["id_profil_regis"];
                this.columnvaleur = base.Columns["valeur"];
            }
            
            private void InitClass() {
                this.columncle = new global::System.Data.DataColumn("cle", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncle);
                this.columnid_profil = new global::System.Data.DataColumn("id_profil", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_profil);
                this.columnid_profil_regis = new global::System.Data.DataColumn("id_profil_regis", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_profil_regis);
                this.columnvaleur = new global::System.Data.DataColumn("valeur", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnvaleur);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmp_profil_regisRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_profil_regisRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmp_profil_regisRow : global::System.Data.DataRow {
            
            private crmp_profil_regisDataTable tablecrmp_profil_regis;
            
            internal crmp_profil_regisRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_profil_regis = ((crmp_profil_regisDataTable)(this.Table));
            }
            
            public string cle {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_profil_regis.cleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cle\' in table \'crmp_profil_regis\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_profil_regis.cleColumn] = value;
                }
            }
            
            public int id_profil {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_profil_regis.id_profilColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_profil\' in table \'crmp_profil_regis\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_profil_regis.id_profilColumn] = value;
                }
            }
            
            public int id_profil_regis {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_profil_regis.id_profil_regisColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_profil_regis\' in table \'crmp_profil_regis\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_profil_regis.id_profil_regisColumn] = value;
                }
            }
            
            public string valeur {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_profil_regis.valeurColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'valeur\' in table \'crmp_profil_regis\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_profil_regis.valeurColumn] = value;
                }
            }
            
            public crmp_profilRow crmp_profilRow {
                get {
                    return ((crmp_profilRow)(this.GetParentRow(this.Table.ParentRelations["crmp_profil_crmp_profil_regis"])));
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmp_profil_regisRowChangeEvent : global::System.EventArgs {
            
            private crmp_profil_regisRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmp_profil_regisRowChangeEvent(crmp_profil_regisRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmp_profil_regisRow Row {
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
        public partial class data_ChampDataTable : global::System.Data.TypedTableBase<data_ChampRow> {
            
            private global::System.Data.DataColumn columnid_table;
            
            private global::System.Data.DataColumn columnlib_champ;
            
            private global::System.Data.DataColumn columnnum_champ;
            
            private global::System.Data.DataColumn columnopt_invisible;
            
            public data_ChampDataTable() {
                this.TableName = "data_Champ";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_tableColumn {
                get {
                    return this.columnid_table;
                }
            }
            
            public global::System.Data.DataColumn lib_champColumn {
                get {
                    return this.columnlib_champ;
                }
            }
            
            public global::System.Data.DataColumn num_champColumn {
                get {
                    return this.columnnum_champ;
                }
            }
            
            public global::System.Data.DataColumn opt_invisibleColumn {
                get {
                    return this.columnopt_invisible;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public data_ChampRow this[int index] {
                get {
                    return ((data_ChampRow)(this.Rows[index]));
                }
            }
            
            public void Adddata_ChampRow(data_ChampRow row) {
                this.Rows.Add(row);
            }
            
            public data_ChampRow Newdata_ChampRow() {
                return ((data_ChampRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                data_ChampDataTable cln = ((data_ChampDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new data_ChampDataTable();
            }
            
            internal void InitVars() {
                this.columnid_table = base.Columns["id_table"];
                this.columnlib_champ = base.Columns["lib_champ"];
                this.columnnum_champ = base.Columns["num_champ"];
                this.columnopt_invisible = base.Columns["opt_invisible"];
            }
            
            private void InitClass() {
                this.columnid_table = new global::System.Data.DataColumn("id_table", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_table);
                this.columnlib_champ = new global::System.Data.DataColumn("lib_champ", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_champ);
                this.columnnum_champ = new global::System.Data.DataColumn("num_champ", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnum_champ);
                this.columnopt_invisible = new global::System.Data.DataColumn("opt_invisible", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnopt_invisible);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new data_ChampRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(data_ChampRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class data_ChampRow : global::System.Data.DataRow {
            
            private data_ChampDataTable tabledata_Champ;
            
            internal data_ChampRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledata_Champ = ((data_ChampDataTable)(this.Table));
            }
            
            public short id_table {
                get {
                    try {
                        return ((short)(this[this.tabledata_Champ.id_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_table\' in table \'data_Champ\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledata_Champ.id_tableColumn] = value;
                }
            }
            
            public string lib_champ {
                get {
                    try {
                        return ((string)(this[this.tabledata_Champ.lib_champColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_champ\' in table \'data_Champ\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledata_Champ.lib_champColumn] = value;
                }
            }
            
            public int num_champ {
                get {
                    try {
                        return ((int)(this[this.tabledata_Champ.num_champColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'num_champ\' in table \'data_Champ\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledata_Champ.num_champColumn] = value;
                }
            }
            
            public bool opt_invisible {
                get {
                    try {
                        return ((bool)(this[this.tabledata_Champ.opt_invisibleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'opt_invisible\' in table \'data_Champ\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledata_Champ.opt_invisibleColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class data_ChampRowChangeEvent : global::System.EventArgs {
            
            private data_ChampRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public data_ChampRowChangeEvent(data_ChampRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public data_ChampRow Row {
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
        public partial class data_TableDataTable : global::System.Data.TypedTableBase<data_TableRow> {

            private global::System.Data.DataColumn columnlib_table;

            public global::System.Data.DataColumn lib_tableColumn {
                get {
                    return this.columnlib_table;
                }
            }
            
            private global::System.Data.DataColumn columnid_table;
            
            public data_TableDataTable() {
                this.TableName = "data_Table";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_tableColumn {
                get {
                    return this.columnid_table;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public data_TableRow this[int index] {
                get {
                    return ((data_TableRow)(this.Rows[index]));
                }
            }
            
            public void Adddata_TableRow(data_TableRow row) {
                this.Rows.Add(row);
            }
            
            public data_TableRow Newdata_TableRow() {
                return ((data_TableRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                data_TableDataTable cln = ((data_TableDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new data_TableDataTable();
            }
            
            internal void InitVars() {
                this.columnid_table = base.Columns["id_table"];
                this.columnlib_table = base.Columns["lib_table"];
            }
            
            private void InitClass() {
                this.columnid_table = new global::System.Data.DataColumn("id_table", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_table);
                this.columnlib_table = new global::System.Data.DataColumn("lib_table", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_table);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new data_TableRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(data_TableRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class data_TableRow : global::System.Data.DataRow {

            public string lib_table {
                get {
                    try {
                        return ((string)(this[this.tabledata_Table.lib_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_table\' in table \'data_Table\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledata_Table.lib_tableColumn] = value;
                }
            }
            
            private data_TableDataTable tabledata_Table;
            
            internal data_TableRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledata_Table = ((data_TableDataTable)(this.Table));
            }
            
            public short id_table {
                get {
                    try {
                        return ((short)(this[this.tabledata_Table.id_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_table\' in table \'data_Table\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledata_Table.id_tableColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class data_TableRowChangeEvent : global::System.EventArgs {
            
            private data_TableRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public data_TableRowChangeEvent(data_TableRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public data_TableRow Row {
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
        public partial class data_Type_RelationDataTable : global::System.Data.TypedTableBase<data_Type_RelationRow> {
            
            private global::System.Data.DataColumn columnid_type_relation;
            
            private global::System.Data.DataColumn columnlib_type_relation;
            
            public data_Type_RelationDataTable() {
                this.TableName = "data_Type_Relation";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_type_relationColumn {
                get {
                    return this.columnid_type_relation;
                }
            }
            
            public global::System.Data.DataColumn lib_type_relationColumn {
                get {
                    return this.columnlib_type_relation;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public data_Type_RelationRow this[int index] {
                get {
                    return ((data_Type_RelationRow)(this.Rows[index]));
                }
            }
            
            public void Adddata_Type_RelationRow(data_Type_RelationRow row) {
                this.Rows.Add(row);
            }
            
            public data_Type_RelationRow Newdata_Type_RelationRow() {
                return ((data_Type_RelationRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                data_Type_RelationDataTable cln = ((data_Type_RelationDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new data_Type_RelationDataTable();
            }
            
            internal void InitVars() {
                this.columnid_type_relation = base.Columns["id_type_relation"];
                this.columnlib_type_relation = base.Columns["lib_type_relation"];
            }
            
            private void InitClass() {
                this.columnid_type_relation = new global::System.Data.DataColumn("id_type_relation", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_type_relation);
                this.columnlib_type_relation = new global::System.Data.DataColumn("lib_type_relation", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_type_relation);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new data_Type_RelationRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(data_Type_RelationRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class data_Type_RelationRow : global::System.Data.DataRow {
            
            private data_Type_RelationDataTable tabledata_Type_Relation;
            
            internal data_Type_RelationRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledata_Type_Relation = ((data_Type_RelationDataTable)(this.Table));
            }
            
            public byte id_type_relation {
                get {
                    try {
                        return ((byte)(this[this.tabledata_Type_Relation.id_type_relationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_type_relation\' in table \'data_Type_Relation\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledata_Type_Relation.id_type_relationColumn] = value;
                }
            }
            
            public string lib_type_relation {
                get {
                    try {
                        return ((string)(this[this.tabledata_Type_Relation.lib_type_relationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_type_relation\' in table \'data_Type_Relation\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledata_Type_Relation.lib_type_relationColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class data_Type_RelationRowChangeEvent : global::System.EventArgs {
            
            private data_Type_RelationRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public data_Type_RelationRowChangeEvent(data_Type_RelationRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public data_Type_RelationRow Row {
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
