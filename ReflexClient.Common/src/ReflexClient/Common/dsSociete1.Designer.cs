#pragma warning disable 1591
// Generated from the parts' uses of dsSociete1.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsSociete1")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsSociete1 : global::System.Data.DataSet {
        
        private crmd_societeDataTable tablecrmd_societe;
        
        public dsSociete1() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_societeDataTable crmd_societe {
            get {
                return this.tablecrmd_societe;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsSociete1 cln = ((dsSociete1)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmd_societe = ((crmd_societeDataTable)(base.Tables["crmd_societe"]));
            if ((this.tablecrmd_societe != null)) {
                this.tablecrmd_societe.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsSociete1";
            this.EnforceConstraints = true;
            this.tablecrmd_societe = new crmd_societeDataTable();
            base.Tables.Add(this.tablecrmd_societe);
        }
        
        public delegate void crmd_societeRowChangeEventHandler(object sender, crmd_societeRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_societeDataTable : global::System.Data.TypedTableBase<crmd_societeRow> {
            private global::System.Data.DataColumn columnid_suivi_affaire;
            
            public global::System.Data.DataColumn id_suivi_affaireColumn {
                get {
                    return this.columnid_suivi_affaire;
                }
            }
            
            
            private global::System.Data.DataColumn columnannule;
            
            private global::System.Data.DataColumn columncod_pays;
            
            private global::System.Data.DataColumn columnfavori;
            
            private global::System.Data.DataColumn columnfiltre_equipe;
            
            private global::System.Data.DataColumn columnfiltre_mes;
            
            private global::System.Data.DataColumn columnfiltre_visible;
            
            private global::System.Data.DataColumn columnid_commercial;
            
            private global::System.Data.DataColumn columnid_commercial_2;
            
            private global::System.Data.DataColumn columnid_commercial_3;
            
            private global::System.Data.DataColumn columnid_groupe;
            
            private global::System.Data.DataColumn columnid_societe;
            
            private global::System.Data.DataColumn columnid_type_relation;
            
            private global::System.Data.DataColumn columnlib_categorie;
            
            private global::System.Data.DataColumn columnlib_commercial;
            
            private global::System.Data.DataColumn columnlib_dern_etat;
            
            private global::System.Data.DataColumn columnlib_groupe;
            
            private global::System.Data.DataColumn columnlib_sect_activite;
            
            private global::System.Data.DataColumn columnlib_sect_geo;
            
            private global::System.Data.DataColumn columnlib_societe;
            
            private global::System.Data.DataColumn columnlib_suivi_affaire;
            
            private global::System.Data.DataColumn columnlib_type_relation;
            
            private global::System.Data.DataColumn columnrang;
            
            public crmd_societeDataTable() {
                this.TableName = "crmd_societe";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn annuleColumn {
                get {
                    return this.columnannule;
                }
            }
            
            public global::System.Data.DataColumn cod_paysColumn {
                get {
                    return this.columncod_pays;
                }
            }
            
            public global::System.Data.DataColumn favoriColumn {
                get {
                    return this.columnfavori;
                }
            }
            
            public global::System.Data.DataColumn filtre_equipeColumn {
                get {
                    return this.columnfiltre_equipe;
                }
            }
            
            public global::System.Data.DataColumn filtre_mesColumn {
                get {
                    return this.columnfiltre_mes;
                }
            }
            
            public global::System.Data.DataColumn filtre_visibleColumn {
                get {
                    return this.columnfiltre_visible;
                }
            }
            
            public global::System.Data.DataColumn id_commercialColumn {
                get {
                    return this.columnid_commercial;
                }
            }
            
            public global::System.Data.DataColumn id_commercial_2Column {
                get {
                    return this.columnid_commercial_2;
                }
            }
            
            public global::System.Data.DataColumn id_commercial_3Column {
                get {
                    return this.columnid_commercial_3;
                }
            }
            
            public global::System.Data.DataColumn id_groupeColumn {
                get {
                    return this.columnid_groupe;
                }
            }
            
            public global::System.Data.DataColumn id_societeColumn {
                get {
                    return this.columnid_societe;
                }
            }
            
            public global::System.Data.DataColumn id_type_relationColumn {
                get {
                    return this.columnid_type_relation;
                }
            }
            
            public global::System.Data.DataColumn lib_categorieColumn {
                get {
                    return this.columnlib_categorie;
                }
            }
            
            public global::System.Data.DataColumn lib_commercialColumn {
                get {
                    return this.columnlib_commercial;
                }
            }
            
            public global::System.Data.DataColumn lib_dern_etatColumn {
                get {
                    return this.columnlib_dern_etat;
                }
            }
            
            public global::System.Data.DataColumn lib_groupeColumn {
                get {
                    return this.columnlib_groupe;
                }
            }
            
            public global::System.Data.DataColumn lib_sect_activiteColumn {
                get {
                    return this.columnlib_sect_activite;
                }
            }
            
            public global::System.Data.DataColumn lib_sect_geoColumn {
                get {
                    return this.columnlib_sect_geo;
                }
            }
            
            public global::System.Data.DataColumn lib_societeColumn {
                get {
                    return this.columnlib_societe;
                }
            }
            
            public global::System.Data.DataColumn lib_suivi_affaireColumn {
                get {
                    return this.columnlib_suivi_affaire;
                }
            }
            
            public global::System.Data.DataColumn lib_type_relationColumn {
                get {
                    return this.columnlib_type_relation;
                }
            }
            
            public global::System.Data.DataColumn rangColumn {
                get {
                    return this.columnrang;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmd_societeRow this[int index] {
                get {
                    return ((crmd_societeRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_societeRow(crmd_societeRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_societeRow Newcrmd_societeRow() {
                return ((crmd_societeRow)(this.NewRow()));
            }
            
            public crmd_societeRow FindByid_societe(int id_societe) {
                return ((crmd_societeRow)(this.Rows.Find(new object[] {
                            id_societe})));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_societeDataTable cln = ((crmd_societeDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_societeDataTable();
            }
            
            internal void InitVars() {
                this.columnid_suivi_affaire = base.Columns["id_suivi_affaire"];
                this.columnannule = base.Columns["annule"];
                this.columncod_pays = base.Columns["cod_pays"];
                this.columnfavori = base.Columns["favori"];
                this.columnfiltre_equipe = base.Columns["filtre_equipe"];
                this.columnfiltre_mes = base.Columns["filtre_mes"];
                this.columnfiltre_visible = base.Columns["filtre_visible"];
                this.columnid_commercial = base.Columns["id_commercial"];
                this.columnid_commercial_2 = base.Columns["id_commercial_2"];
                this.columnid_commercial_3 = base.Columns["id_commercial_3"];
                this.columnid_groupe = base.Columns["id_groupe"];
                this.columnid_societe = base.Columns["id_societe"];
                this.columnid_type_relation = base.Columns["id_type_relation"];
                this.columnlib_categorie = base.Columns["lib_categorie"];
                this.columnlib_commercial = base.Columns["lib_commercial"];
                this.columnlib_dern_etat = base.Columns["lib_dern_etat"];
                this.columnlib_groupe = base.Columns["lib_groupe"];
                this.columnlib_sect_activite = base.Columns["lib_sect_activite"];
                this.columnlib_sect_geo = base.Columns["lib_sect_geo"];
                this.columnlib_societe = base.Columns["lib_societe"];
                this.columnlib_suivi_affaire = base.Columns["lib_suivi_affaire"];
                this.columnlib_type_relation = base.Columns["lib_type_relation"];
                this.columnrang = base.Columns["rang"];
            }
            
            private void InitClass() {
                this.columnid_suivi_affaire = new global::System.Data.DataColumn("id_suivi_affaire", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_suivi_affaire);
                this.columnannule = new global::System.Data.DataColumn("annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannule);
                this.columncod_pays = new global::System.Data.DataColumn("cod_pays", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncod_pays);
                this.columnfavori = new global::System.Data.DataColumn("favori", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnfavori);
                this.columnfiltre_equipe = new global::System.Data.DataColumn("filtre_equipe", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnfiltre_equipe);
                this.columnfiltre_mes = new global::System.Data.DataColumn("filtre_mes", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnfiltre_mes);
                this.columnfiltre_visible = new global::System.Data.DataColumn("filtre_visible", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnfiltre_visible);
                this.columnid_commercial = new global::System.Data.DataColumn("id_commercial", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_commercial);
                this.columnid_commercial_2 = new global::System.Data.DataColumn("id_commercial_2", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_commercial_2);
                this.columnid_commercial_3 = new global::System.Data.DataColumn("id_commercial_3", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_commercial_3);
                this.columnid_groupe = new global::System.Data.DataColumn("id_groupe", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_groupe);
                this.columnid_societe = new global::System.Data.DataColumn("id_societe", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_societe);
                this.columnid_type_relation = new global::System.Data.DataColumn("id_type_relation", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_type_relation);
                this.columnlib_categorie = new global::System.Data.DataColumn("lib_categorie", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_categorie);
                this.columnlib_commercial = new global::System.Data.DataColumn("lib_commercial", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_commercial);
                this.columnlib_dern_etat = new global::System.Data.DataColumn("lib_dern_etat", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_dern_etat);
                this.columnlib_groupe = new global::System.Data.DataColumn("lib_groupe", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_groupe);
                this.columnlib_sect_activite = new global::System.Data.DataColumn("lib_sect_activite", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_sect_activite);
                this.columnlib_sect_geo = new global::System.Data.DataColumn("lib_sect_geo", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_sect_geo);
                this.columnlib_societe = new global::System.Data.DataColumn("lib_societe", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_societe);
                this.columnlib_suivi_affaire = new global::System.Data.DataColumn("lib_suivi_affaire", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_suivi_affaire);
                this.columnlib_type_relation = new global::System.Data.DataColumn("lib_type_relation", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_type_relation);
                this.columnrang = new global::System.Data.DataColumn("rang", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnrang);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnid_societe}, true));
                this.columnid_societe.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_societeRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmd_societeRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_societeRow : global::System.Data.DataRow {
            public int id_suivi_affaire {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.id_suivi_affaireColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_suivi_affaire\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_suivi_affaireColumn] = value;
                }
            }
            
            
            private crmd_societeDataTable tablecrmd_societe;
            
            internal crmd_societeRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_societe = ((crmd_societeDataTable)(this.Table));
            }
            
            public bool annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_societe.annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annule\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.annuleColumn] = value;
                }
            }
            
            public string cod_pays {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.cod_paysColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_pays\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.cod_paysColumn] = value;
                }
            }
            
            public bool favori {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_societe.favoriColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'favori\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.favoriColumn] = value;
                }
            }
            
            public string filtre_equipe {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.filtre_equipeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'filtre_equipe\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.filtre_equipeColumn] = value;
                }
            }
            
            public string filtre_mes {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.filtre_mesColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'filtre_mes\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.filtre_mesColumn] = value;
                }
            }
            
            public bool filtre_visible {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_societe.filtre_visibleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'filtre_visible\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.filtre_visibleColumn] = value;
                }
            }
            
            public int id_commercial {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.id_commercialColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_commercial\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_commercialColumn] = value;
                }
            }
            
            public int id_commercial_2 {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.id_commercial_2Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_commercial_2\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_commercial_2Column] = value;
                }
            }
            
            public int id_commercial_3 {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.id_commercial_3Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_commercial_3\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_commercial_3Column] = value;
                }
            }
            
            public int id_groupe {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.id_groupeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_groupe\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_groupeColumn] = value;
                }
            }
            
            public int id_societe {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.id_societeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_societe\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_societeColumn] = value;
                }
            }
            
            public byte id_type_relation {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_societe.id_type_relationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_type_relation\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_type_relationColumn] = value;
                }
            }
            
            public string lib_categorie {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.lib_categorieColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_categorie\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.lib_categorieColumn] = value;
                }
            }
            
            public string lib_commercial {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.lib_commercialColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_commercial\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.lib_commercialColumn] = value;
                }
            }
            
            public string lib_dern_etat {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.lib_dern_etatColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_dern_etat\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.lib_dern_etatColumn] = value;
                }
            }
            
            public string lib_groupe {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.lib_groupeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_groupe\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.lib_groupeColumn] = value;
                }
            }
            
            public string lib_sect_activite {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.lib_sect_activiteColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_sect_activite\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.lib_sect_activiteColumn] = value;
                }
            }
            
            public string lib_sect_geo {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.lib_sect_geoColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_sect_geo\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.lib_sect_geoColumn] = value;
                }
            }
            
            public string lib_societe {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.lib_societeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_societe\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.lib_societeColumn] = value;
                }
            }
            
            public string lib_suivi_affaire {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.lib_suivi_affaireColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_suivi_affaire\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.lib_suivi_affaireColumn] = value;
                }
            }
            
            public string lib_type_relation {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.lib_type_relationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_type_relation\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.lib_type_relationColumn] = value;
                }
            }
            
            public int rang {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.rangColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'rang\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.rangColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_societeRowChangeEvent : global::System.EventArgs {
            
            private crmd_societeRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_societeRowChangeEvent(crmd_societeRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_societeRow Row {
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
