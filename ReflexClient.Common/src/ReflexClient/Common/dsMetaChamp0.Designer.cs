#pragma warning disable 1591
// Generated from the parts' uses of dsMetaChamp0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsMetaChamp0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsMetaChamp0 : global::System.Data.DataSet {
        
        private crmp_meta_champDataTable tablecrmp_meta_champ;
        
        public dsMetaChamp0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_meta_champDataTable crmp_meta_champ {
            get {
                return this.tablecrmp_meta_champ;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsMetaChamp0 cln = ((dsMetaChamp0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmp_meta_champ = ((crmp_meta_champDataTable)(base.Tables["crmp_meta_champ"]));
            if ((this.tablecrmp_meta_champ != null)) {
                this.tablecrmp_meta_champ.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsMetaChamp0";
            this.EnforceConstraints = true;
            this.tablecrmp_meta_champ = new crmp_meta_champDataTable();
            base.Tables.Add(this.tablecrmp_meta_champ);
        }
        
        public delegate void crmp_meta_champRowChangeEventHandler(object sender, crmp_meta_champRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmp_meta_champDataTable : global::System.Data.TypedTableBase<crmp_meta_champRow> {
            private global::System.Data.DataColumn columnmemo_champ;
            
            public global::System.Data.DataColumn memo_champColumn {
                get {
                    return this.columnmemo_champ;
                }
            }
            
            
            private global::System.Data.DataColumn columnRow;
            
            private global::System.Data.DataColumn columnactif;
            
            private global::System.Data.DataColumn columncod_couleur;
            
            private global::System.Data.DataColumn columnecran_nb_lignes;
            
            private global::System.Data.DataColumn columnecran_num_colonne;
            
            private global::System.Data.DataColumn columnecran_num_ligne;
            
            private global::System.Data.DataColumn columnid_meta_champ;
            
            private global::System.Data.DataColumn columnid_meta_list;
            
            private global::System.Data.DataColumn columnid_meta_onglet;
            
            private global::System.Data.DataColumn columnid_table;
            
            private global::System.Data.DataColumn columnlib_champ;
            
            private global::System.Data.DataColumn columnnb_decimale;
            
            private global::System.Data.DataColumn columnnum_champ;
            
            private global::System.Data.DataColumn columntype_champ;
            
            public crmp_meta_champDataTable() {
                this.TableName = "crmp_meta_champ";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn RowColumn {
                get {
                    return this.columnRow;
                }
            }
            
            public global::System.Data.DataColumn actifColumn {
                get {
                    return this.columnactif;
                }
            }
            
            public global::System.Data.DataColumn cod_couleurColumn {
                get {
                    return this.columncod_couleur;
                }
            }
            
            public global::System.Data.DataColumn ecran_nb_lignesColumn {
                get {
                    return this.columnecran_nb_lignes;
                }
            }
            
            public global::System.Data.DataColumn ecran_num_colonneColumn {
                get {
                    return this.columnecran_num_colonne;
                }
            }
            
            public global::System.Data.DataColumn ecran_num_ligneColumn {
                get {
                    return this.columnecran_num_ligne;
                }
            }
            
            public global::System.Data.DataColumn id_meta_champColumn {
                get {
                    return this.columnid_meta_champ;
                }
            }
            
            public global::System.Data.DataColumn id_meta_listColumn {
                get {
                    return this.columnid_meta_list;
                }
            }
            
            public global::System.Data.DataColumn id_meta_ongletColumn {
                get {
                    return this.columnid_meta_onglet;
                }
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
            
            public global::System.Data.DataColumn nb_decimaleColumn {
                get {
                    return this.columnnb_decimale;
                }
            }
            
            public global::System.Data.DataColumn num_champColumn {
                get {
                    return this.columnnum_champ;
                }
            }
            
            public global::System.Data.DataColumn type_champColumn {
                get {
                    return this.columntype_champ;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmp_meta_champRow this[int index] {
                get {
                    return ((crmp_meta_champRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_meta_champRow(crmp_meta_champRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_meta_champRow Newcrmp_meta_champRow() {
                return ((crmp_meta_champRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_meta_champDataTable cln = ((crmp_meta_champDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_meta_champDataTable();
            }
            
            internal void InitVars() {
                this.columnmemo_champ = base.Columns["memo_champ"];
                this.columnRow = base.Columns["Row"];
                this.columnactif = base.Columns["actif"];
                this.columncod_couleur = base.Columns["cod_couleur"];
                this.columnecran_nb_lignes = base.Columns["ecran_nb_lignes"];
                this.columnecran_num_colonne = base.Columns["ecran_num_colonne"];
                this.columnecran_num_ligne = base.Columns["ecran_num_ligne"];
                this.columnid_meta_champ = base.Columns["id_meta_champ"];
                this.columnid_meta_list = base.Columns["id_meta_list"];
                this.columnid_meta_onglet = base.Columns["id_meta_onglet"];
                this.columnid_table = base.Columns["id_table"];
                this.columnlib_champ = base.Columns["lib_champ"];
                this.columnnb_decimale = base.Columns["nb_decimale"];
                this.columnnum_champ = base.Columns["num_champ"];
                this.columntype_champ = base.Columns["type_champ"];
            }
            
            private void InitClass() {
                this.columnmemo_champ = new global::System.Data.DataColumn("memo_champ", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmemo_champ);
                this.columnRow = new global::System.Data.DataColumn("Row", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnRow);
                this.columnactif = new global::System.Data.DataColumn("actif", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnactif);
                this.columncod_couleur = new global::System.Data.DataColumn("cod_couleur", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncod_couleur);
                this.columnecran_nb_lignes = new global::System.Data.DataColumn("ecran_nb_lignes", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnecran_nb_lignes);
                this.columnecran_num_colonne = new global::System.Data.DataColumn("ecran_num_colonne", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnecran_num_colonne);
                this.columnecran_num_ligne = new global::System.Data.DataColumn("ecran_num_ligne", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnecran_num_ligne);
                this.columnid_meta_champ = new global::System.Data.DataColumn("id_meta_champ", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_meta_champ);
                this.columnid_meta_list = new global::System.Data.DataColumn("id_meta_list", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_meta_list);
                this.columnid_meta_onglet = new global::System.Data.DataColumn("id_meta_onglet", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_meta_onglet);
                this.columnid_table = new global::System.Data.DataColumn("id_table", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_table);
                this.columnlib_champ = new global::System.Data.DataColumn("lib_champ", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_champ);
                this.columnnb_decimale = new global::System.Data.DataColumn("nb_decimale", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnb_decimale);
                this.columnnum_champ = new global::System.Data.DataColumn("num_champ", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnum_champ);
                this.columntype_champ = new global::System.Data.DataColumn("type_champ", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columntype_champ);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmp_meta_champRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_meta_champRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmp_meta_champRow : global::System.Data.DataRow {
            public string memo_champ {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_meta_champ.memo_champColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'memo_champ\' in table \'crmp_meta_champ\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_meta_champ.memo_champColumn] = value;
                }
            }
            
            
            private crmp_meta_champDataTable tablecrmp_meta_champ;
            
            internal crmp_meta_champRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_meta_champ = ((crmp_meta_champDataTable)(this.Table));
            }
            
            public string Row {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_meta_champ.RowColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Row\' in table \'crmp_meta_champ\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_meta_champ.RowColumn] = value;
                }
            }
            
            public bool actif {
                get {
                    try {
                        return ((bool)(this[this.tablecrmp_meta_champ.actifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'actif\' in table \'crmp_meta_champ\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_meta_champ.actifColumn] = value;
                }
            }
            
            public string cod_couleur {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_meta_champ.cod_couleurColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_couleur\' in table \'crmp_meta_champ\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_meta_champ.cod_couleurColumn] = value;
                }
            }
            
            public string ecran_nb_lignes {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_meta_champ.ecran_nb_lignesColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ecran_nb_lignes\' in table \'crmp_meta_champ\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_meta_champ.ecran_nb_lignesColumn] = value;
                }
            }
            
            public string ecran_num_colonne {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_meta_champ.ecran_num_colonneColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ecran_num_colonne\' in table \'crmp_meta_champ\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_meta_champ.ecran_num_colonneColumn] = value;
                }
            }
            
            public string ecran_num_ligne {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_meta_champ.ecran_num_ligneColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ecran_num_ligne\' in table \'crmp_meta_champ\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_meta_champ.ecran_num_ligneColumn] = value;
                }
            }
            
            public int id_meta_champ {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_meta_champ.id_meta_champColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_meta_champ\' in table \'crmp_meta_champ\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_meta_champ.id_meta_champColumn] = value;
                }
            }
            
            public int id_meta_list {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_meta_champ.id_meta_listColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_meta_list\' in table \'crmp_meta_champ\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_meta_champ.id_meta_listColumn] = value;
                }
            }
            
            public int id_meta_onglet {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_meta_champ.id_meta_ongletColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_meta_onglet\' in table \'crmp_meta_champ\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_meta_champ.id_meta_ongletColumn] = value;
                }
            }
            
            public short id_table {
                get {
                    try {
                        return ((short)(this[this.tablecrmp_meta_champ.id_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_table\' in table \'crmp_meta_champ\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_meta_champ.id_tableColumn] = value;
                }
            }
            
            public string lib_champ {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_meta_champ.lib_champColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_champ\' in table \'crmp_meta_champ\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_meta_champ.lib_champColumn] = value;
                }
            }
            
            public int nb_decimale {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_meta_champ.nb_decimaleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'nb_decimale\' in table \'crmp_meta_champ\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_meta_champ.nb_decimaleColumn] = value;
                }
            }
            
            public int num_champ {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_meta_champ.num_champColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'num_champ\' in table \'crmp_meta_champ\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_meta_champ.num_champColumn] = value;
                }
            }
            
            public string type_champ {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_meta_champ.type_champColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'type_champ\' in table \'crmp_meta_champ\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_meta_champ.type_champColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmp_meta_champRowChangeEvent : global::System.EventArgs {
            
            private crmp_meta_champRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmp_meta_champRowChangeEvent(crmp_meta_champRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmp_meta_champRow Row {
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
