#pragma warning disable 1591
// Generated from the parts' uses of dsContact1.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsContact1")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsContact1 : global::System.Data.DataSet {
        
        private crmd_contactDataTable tablecrmd_contact;
        
        public dsContact1() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_contactDataTable crmd_contact {
            get {
                return this.tablecrmd_contact;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsContact1 cln = ((dsContact1)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmd_contact = ((crmd_contactDataTable)(base.Tables["crmd_contact"]));
            if ((this.tablecrmd_contact != null)) {
                this.tablecrmd_contact.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsContact1";
            this.EnforceConstraints = true;
            this.tablecrmd_contact = new crmd_contactDataTable();
            base.Tables.Add(this.tablecrmd_contact);
        }
        
        public delegate void crmd_contactRowChangeEventHandler(object sender, crmd_contactRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_contactDataTable : global::System.Data.TypedTableBase<crmd_contactRow> {
            private global::System.Data.DataColumn columnprincipal_etablis;
            
            public global::System.Data.DataColumn principal_etablisColumn {
                get {
                    return this.columnprincipal_etablis;
                }
            }
            
            private global::System.Data.DataColumn columnprincipal;
            
            public global::System.Data.DataColumn principalColumn {
                get {
                    return this.columnprincipal;
                }
            }
            
            private global::System.Data.DataColumn columnannule;
            
            public global::System.Data.DataColumn annuleColumn {
                get {
                    return this.columnannule;
                }
            }
            
            private global::System.Data.DataColumn columnid_suivi_affaire;
            
            public global::System.Data.DataColumn id_suivi_affaireColumn {
                get {
                    return this.columnid_suivi_affaire;
                }
            }
            
            private global::System.Data.DataColumn columnlib_civilite;
            
            public global::System.Data.DataColumn lib_civiliteColumn {
                get {
                    return this.columnlib_civilite;
                }
            }
            
            private global::System.Data.DataColumn columnlib_titre;
            
            public global::System.Data.DataColumn lib_titreColumn {
                get {
                    return this.columnlib_titre;
                }
            }
            
            
            private global::System.Data.DataColumn columnemail_pro;
            
            private global::System.Data.DataColumn columnfavori;
            
            private global::System.Data.DataColumn columnfiltre_equipe;
            
            private global::System.Data.DataColumn columnfiltre_mes;
            
            private global::System.Data.DataColumn columnfiltre_visible;
            
            private global::System.Data.DataColumn columnid_commercial;
            
            private global::System.Data.DataColumn columnid_commercial_2;
            
            private global::System.Data.DataColumn columnid_commercial_3;
            
            private global::System.Data.DataColumn columnid_contact;
            
            private global::System.Data.DataColumn columnid_etablissement;
            
            private global::System.Data.DataColumn columnid_groupe;
            
            private global::System.Data.DataColumn columnid_societe;
            
            private global::System.Data.DataColumn columnid_type_relation;
            
            private global::System.Data.DataColumn columnlib_etablis;
            
            private global::System.Data.DataColumn columnlib_societe;
            
            private global::System.Data.DataColumn columnlib_type_relation;
            
            private global::System.Data.DataColumn columnnom_prenom_contact;
            
            private global::System.Data.DataColumn columnrang;
            
            public crmd_contactDataTable() {
                this.TableName = "crmd_contact";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn email_proColumn {
                get {
                    return this.columnemail_pro;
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
            
            public global::System.Data.DataColumn id_contactColumn {
                get {
                    return this.columnid_contact;
                }
            }
            
            public global::System.Data.DataColumn id_etablissementColumn {
                get {
                    return this.columnid_etablissement;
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
            
            public global::System.Data.DataColumn lib_etablisColumn {
                get {
                    return this.columnlib_etablis;
                }
            }
            
            public global::System.Data.DataColumn lib_societeColumn {
                get {
                    return this.columnlib_societe;
                }
            }
            
            public global::System.Data.DataColumn lib_type_relationColumn {
                get {
                    return this.columnlib_type_relation;
                }
            }
            
            public global::System.Data.DataColumn nom_prenom_contactColumn {
                get {
                    return this.columnnom_prenom_contact;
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
            
            public crmd_contactRow this[int index] {
                get {
                    return ((crmd_contactRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_contactRow(crmd_contactRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_contactRow Newcrmd_contactRow() {
                return ((crmd_contactRow)(this.NewRow()));
            }
            
            public crmd_contactRow FindByid_contact(int id_contact) {
                return ((crmd_contactRow)(this.Rows.Find(new object[] {
                            id_contact})));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_contactDataTable cln = ((crmd_contactDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_contactDataTable();
            }
            
            internal void InitVars() {
                this.columnprincipal_etablis = base.Columns["principal_etablis"];
                this.columnprincipal = base.Columns["principal"];
                this.columnannule = base.Columns["annule"];
                this.columnid_suivi_affaire = base.Columns["id_suivi_affaire"];
                this.columnlib_civilite = base.Columns["lib_civilite"];
                this.columnlib_titre = base.Columns["lib_titre"];
                this.columnemail_pro = base.Columns["email_pro"];
                this.columnfavori = base.Columns["favori"];
                this.columnfiltre_equipe = base.Columns["filtre_equipe"];
                this.columnfiltre_mes = base.Columns["filtre_mes"];
                this.columnfiltre_visible = base.Columns["filtre_visible"];
                this.columnid_commercial = base.Columns["id_commercial"];
                this.columnid_commercial_2 = base.Columns["id_commercial_2"];
                this.columnid_commercial_3 = base.Columns["id_commercial_3"];
                this.columnid_contact = base.Columns["id_contact"];
                this.columnid_etablissement = base.Columns["id_etablissement"];
                this.columnid_groupe = base.Columns["id_groupe"];
                this.columnid_societe = base.Columns["id_societe"];
                this.columnid_type_relation = base.Columns["id_type_relation"];
                this.columnlib_etablis = base.Columns["lib_etablis"];
                this.columnlib_societe = base.Columns["lib_societe"];
                this.columnlib_type_relation = base.Columns["lib_type_relation"];
                this.columnnom_prenom_contact = base.Columns["nom_prenom_contact"];
                this.columnrang = base.Columns["rang"];
            }
            
            private void InitClass() {
                this.columnprincipal_etablis = new global::System.Data.DataColumn("principal_etablis", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnprincipal_etablis);
                this.columnprincipal = new global::System.Data.DataColumn("principal", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnprincipal);
                this.columnannule = new global::System.Data.DataColumn("annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannule);
                this.columnid_suivi_affaire = new global::System.Data.DataColumn("id_suivi_affaire", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_suivi_affaire);
                this.columnlib_civilite = new global::System.Data.DataColumn("lib_civilite", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_civilite);
                this.columnlib_titre = new global::System.Data.DataColumn("lib_titre", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_titre);
                this.columnemail_pro = new global::System.Data.DataColumn("email_pro", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnemail_pro);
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
                this.columnid_contact = new global::System.Data.DataColumn("id_contact", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_contact);
                this.columnid_etablissement = new global::System.Data.DataColumn("id_etablissement", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_etablissement);
                this.columnid_groupe = new global::System.Data.DataColumn("id_groupe", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_groupe);
                this.columnid_societe = new global::System.Data.DataColumn("id_societe", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_societe);
                this.columnid_type_relation = new global::System.Data.DataColumn("id_type_relation", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_type_relation);
                this.columnlib_etablis = new global::System.Data.DataColumn("lib_etablis", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_etablis);
                this.columnlib_societe = new global::System.Data.DataColumn("lib_societe", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_societe);
                this.columnlib_type_relation = new global::System.Data.DataColumn("lib_type_relation", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_type_relation);
                this.columnnom_prenom_contact = new global::System.Data.DataColumn("nom_prenom_contact", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnom_prenom_contact);
                this.columnrang = new global::System.Data.DataColumn("rang", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnrang);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnid_contact}, true));
                this.columnid_contact.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_contactRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmd_contactRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_contactRow : global::System.Data.DataRow {
            public bool principal_etablis {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_contact.principal_etablisColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'principal_etablis\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.principal_etablisColumn] = value;
                }
            }
            
            public bool principal {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_contact.principalColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'principal\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.principalColumn] = value;
                }
            }
            
            public bool annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_contact.annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annule\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.annuleColumn] = value;
                }
            }
            
            public int id_suivi_affaire {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_contact.id_suivi_affaireColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_suivi_affaire\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.id_suivi_affaireColumn] = value;
                }
            }
            
            public string lib_civilite {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_contact.lib_civiliteColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_civilite\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.lib_civiliteColumn] = value;
                }
            }
            
            public string lib_titre {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_contact.lib_titreColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_titre\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.lib_titreColumn] = value;
                }
            }
            
            
            private crmd_contactDataTable tablecrmd_contact;
            
            internal crmd_contactRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_contact = ((crmd_contactDataTable)(this.Table));
            }
            
            public string email_pro {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_contact.email_proColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'email_pro\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.email_proColumn] = value;
                }
            }
            
            public bool favori {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_contact.favoriColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'favori\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.favoriColumn] = value;
                }
            }
            
            public string filtre_equipe {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_contact.filtre_equipeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'filtre_equipe\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.filtre_equipeColumn] = value;
                }
            }
            
            public string filtre_mes {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_contact.filtre_mesColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'filtre_mes\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.filtre_mesColumn] = value;
                }
            }
            
            public bool filtre_visible {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_contact.filtre_visibleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'filtre_visible\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.filtre_visibleColumn] = value;
                }
            }
            
            public int id_commercial {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_contact.id_commercialColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_commercial\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.id_commercialColumn] = value;
                }
            }
            
            public int id_commercial_2 {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_contact.id_commercial_2Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_commercial_2\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.id_commercial_2Column] = value;
                }
            }
            
            public int id_commercial_3 {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_contact.id_commercial_3Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_commercial_3\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.id_commercial_3Column] = value;
                }
            }
            
            public int id_contact {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_contact.id_contactColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_contact\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.id_contactColumn] = value;
                }
            }
            
            public int id_etablissement {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_contact.id_etablissementColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_etablissement\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.id_etablissementColumn] = value;
                }
            }
            
            public int id_groupe {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_contact.id_groupeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_groupe\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.id_groupeColumn] = value;
                }
            }
            
            public int id_societe {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_contact.id_societeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_societe\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.id_societeColumn] = value;
                }
            }
            
            public byte id_type_relation {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_contact.id_type_relationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_type_relation\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.id_type_relationColumn] = value;
                }
            }
            
            public string lib_etablis {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_contact.lib_etablisColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_etablis\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.lib_etablisColumn] = value;
                }
            }
            
            public string lib_societe {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_contact.lib_societeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_societe\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.lib_societeColumn] = value;
                }
            }
            
            public string lib_type_relation {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_contact.lib_type_relationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_type_relation\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.lib_type_relationColumn] = value;
                }
            }
            
            public string nom_prenom_contact {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_contact.nom_prenom_contactColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'nom_prenom_contact\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.nom_prenom_contactColumn] = value;
                }
            }
            
            public int rang {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_contact.rangColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'rang\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.rangColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_contactRowChangeEvent : global::System.EventArgs {
            
            private crmd_contactRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_contactRowChangeEvent(crmd_contactRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_contactRow Row {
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
