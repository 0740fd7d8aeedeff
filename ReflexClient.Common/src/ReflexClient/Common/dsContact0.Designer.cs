#pragma warning disable 1591
// Generated from the parts' uses of dsContact0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsContact0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsContact0 : global::System.Data.DataSet {
        
        private crmd_contactDataTable tablecrmd_contact;
        
        public dsContact0() {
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
            dsContact0 cln = ((dsContact0)(base.Clone()));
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
            this.DataSetName = "dsContact0";
            this.EnforceConstraints = true;
            this.tablecrmd_contact = new crmd_contactDataTable();
            base.Tables.Add(this.tablecrmd_contact);
        }
        
        public delegate void crmd_contactRowChangeEventHandler(object sender, crmd_contactRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_contactDataTable : global::System.Data.TypedTableBase<crmd_contactRow> {
            
            private global::System.Data.DataColumn columnid_service;
            
            private global::System.Data.DataColumn columnsignataire;
            
            private global::System.Data.DataColumn columndecideur;
            
            private global::System.Data.DataColumn columnid_titre;
            
            private global::System.Data.DataColumn columnid_civilite;
            
            private global::System.Data.DataColumn columnfax;
            
            private global::System.Data.DataColumn columnpager;
            
            private global::System.Data.DataColumn columndate_naissance;
            
            private global::System.Data.DataColumn columnid_nationalite;
            
            private global::System.Data.DataColumn columnnom_assistant;
            
            private global::System.Data.DataColumn columnprenom_assistant;
            
            private global::System.Data.DataColumn columnmemo_titre;
            
            private global::System.Data.DataColumn columndate_consultation;
            
            private global::System.Data.DataColumn columnid_env;
            
            private global::System.Data.DataColumn columnid_user_creation;
            
            private global::System.Data.DataColumn columnid_user_modif;
            
            private global::System.Data.DataColumn columndate_creation;
            
            private global::System.Data.DataColumn columndate_modif;
            
            private global::System.Data.DataColumn columncontact_uid;
            
            private global::System.Data.DataColumn columnsync_date_modif;
            
            private global::System.Data.DataColumn columnannule;
            
            private global::System.Data.DataColumn columnemail_perso;
            
            private global::System.Data.DataColumn columnemail_pro;
            
            private global::System.Data.DataColumn columnfavori;
            
            private global::System.Data.DataColumn columnid_contact;
            
            private global::System.Data.DataColumn columnid_etablissement;
            
            private global::System.Data.DataColumn columnid_societe;
            
            private global::System.Data.DataColumn columnnom;
            
            private global::System.Data.DataColumn columnportable_perso;
            
            private global::System.Data.DataColumn columnportable_pro;
            
            private global::System.Data.DataColumn columnprenom;
            
            private global::System.Data.DataColumn columnprincipal;
            
            private global::System.Data.DataColumn columnprincipal_etablis;
            
            private global::System.Data.DataColumn columnsoundex;
            
            private global::System.Data.DataColumn columntelephone_1;
            
            private global::System.Data.DataColumn columntelephone_2;
            
            private global::System.Data.DataColumn columntelephone_perso;
            
            public crmd_contactDataTable() {
                this.TableName = "crmd_contact";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn annuleColumn {
                get {
                    return this.columnannule;
                }
            }
            
            public global::System.Data.DataColumn email_persoColumn {
                get {
                    return this.columnemail_perso;
                }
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
            
            public global::System.Data.DataColumn id_societeColumn {
                get {
                    return this.columnid_societe;
                }
            }
            
            public global::System.Data.DataColumn nomColumn {
                get {
                    return this.columnnom;
                }
            }
            
            public global::System.Data.DataColumn portable_persoColumn {
                get {
                    return this.columnportable_perso;
                }
            }
            
            public global::System.Data.DataColumn portable_proColumn {
                get {
                    return this.columnportable_pro;
                }
            }
            
            public global::System.Data.DataColumn prenomColumn {
                get {
                    return this.columnprenom;
                }
            }
            
            public global::System.Data.DataColumn principalColumn {
                get {
                    return this.columnprincipal;
                }
            }
            
            public global::System.Data.DataColumn principal_etablisColumn {
                get {
                    return this.columnprincipal_etablis;
                }
            }
            
            public global::System.Data.DataColumn soundexColumn {
                get {
                    return this.columnsoundex;
                }
            }
            
            public global::System.Data.DataColumn telephone_1Column {
                get {
                    return this.columntelephone_1;
                }
            }
            
            public global::System.Data.DataColumn telephone_2Column {
                get {
                    return this.columntelephone_2;
                }
            }
            
            public global::System.Data.DataColumn telephone_persoColumn {
                get {
                    return this.columntelephone_perso;
                }
            }
            
            public global::System.Data.DataColumn id_serviceColumn {
                get {
                    return this.columnid_service;
                }
            }
            
            public global::System.Data.DataColumn signataireColumn {
                get {
                    return this.columnsignataire;
                }
            }
            
            public global::System.Data.DataColumn decideurColumn {
                get {
                    return this.columndecideur;
                }
            }
            
            public global::System.Data.DataColumn id_titreColumn {
                get {
                    return this.columnid_titre;
                }
            }
            
            public global::System.Data.DataColumn id_civiliteColumn {
                get {
                    return this.columnid_civilite;
                }
            }
            
            public global::System.Data.DataColumn faxColumn {
                get {
                    return this.columnfax;
                }
            }
            
            public global::System.Data.DataColumn pagerColumn {
                get {
                    return this.columnpager;
                }
            }
            
            public global::System.Data.DataColumn date_naissanceColumn {
                get {
                    return this.columndate_naissance;
                }
            }
            
            public global::System.Data.DataColumn id_nationaliteColumn {
                get {
                    return this.columnid_nationalite;
                }
            }
            
            public global::System.Data.DataColumn nom_assistantColumn {
                get {
                    return this.columnnom_assistant;
                }
            }
            
            public global::System.Data.DataColumn prenom_assistantColumn {
                get {
                    return this.columnprenom_assistant;
                }
            }
            
            public global::System.Data.DataColumn memo_titreColumn {
                get {
                    return this.columnmemo_titre;
                }
            }
            
            public global::System.Data.DataColumn date_consultationColumn {
                get {
                    return this.columndate_consultation;
                }
            }
            
            public global::System.Data.DataColumn id_envColumn {
                get {
                    return this.columnid_env;
                }
            }
            
            public global::System.Data.DataColumn id_user_creationColumn {
                get {
                    return this.columnid_user_creation;
                }
            }
            
            public global::System.Data.DataColumn id_user_modifColumn {
                get {
                    return this.columnid_user_modif;
                }
            }
            
            public global::System.Data.DataColumn date_creationColumn {
                get {
                    return this.columndate_creation;
                }
            }
            
            public global::System.Data.DataColumn date_modifColumn {
                get {
                    return this.columndate_modif;
                }
            }
            
            public global::System.Data.DataColumn contact_uidColumn {
                get {
                    return this.columncontact_uid;
                }
            }
            
            public global::System.Data.DataColumn sync_date_modifColumn {
                get {
                    return this.columnsync_date_modif;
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
            
            public override global::System.Data.DataTable Clone() {
                crmd_contactDataTable cln = ((crmd_contactDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_contactDataTable();
            }
            
            internal void InitVars() {
                this.columnid_service = base.Columns["id_service"];
                this.columnsignataire = base.Columns["signataire"];
                this.columndecideur = base.Columns["decideur"];
                this.columnid_titre = base.Columns["id_titre"];
                this.columnid_civilite = base.Columns["id_civilite"];
                this.columnfax = base.Columns["fax"];
                this.columnpager = base.Columns["pager"];
                this.columndate_naissance = base.Columns["date_naissance"];
                this.columnid_nationalite = base.Columns["id_nationalite"];
                this.columnnom_assistant = base.Columns["nom_assistant"];
                this.columnprenom_assistant = base.Columns["prenom_assistant"];
                this.columnmemo_titre = base.Columns["memo_titre"];
                this.columndate_consultation = base.Columns["date_consultation"];
                this.columnid_env = base.Columns["id_env"];
                this.columnid_user_creation = base.Columns["id_user_creation"];
                this.columnid_user_modif = base.Columns["id_user_modif"];
                this.columndate_creation = base.Columns["date_creation"];
                this.columndate_modif = base.Columns["date_modif"];
                this.columncontact_uid = base.Columns["contact_uid"];
                this.columnsync_date_modif = base.Columns["sync_date_modif"];
                this.columnannule = base.Columns["annule"];
                this.columnemail_perso = base.Columns["email_perso"];
                this.columnemail_pro = base.Columns["email_pro"];
                this.columnfavori = base.Columns["favori"];
                this.columnid_contact = base.Columns["id_contact"];
                this.columnid_etablissement = base.Columns["id_etablissement"];
                this.columnid_societe = base.Columns["id_societe"];
                this.columnnom = base.Columns["nom"];
                this.columnportable_perso = base.Columns["portable_perso"];
                this.columnportable_pro = base.Columns["portable_pro"];
                this.columnprenom = base.Columns["prenom"];
                this.columnprincipal = base.Columns["principal"];
                this.columnprincipal_etablis = base.Columns["principal_etablis"];
                this.columnsoundex = base.Columns["soundex"];
                this.columntelephone_1 = base.Columns["telephone_1"];
                this.columntelephone_2 = base.Columns["telephone_2"];
                this.columntelephone_perso = base.Columns["telephone_perso"];
            }
            
            private void InitClass() {
                this.columnid_service = new global::System.Data.DataColumn("id_service", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_service);
                this.columnsignataire = new global::System.Data.DataColumn("signataire", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsignataire);
                this.columndecideur = new global::System.Data.DataColumn("decideur", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndecideur);
                this.columnid_titre = new global::System.Data.DataColumn("id_titre", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_titre);
                this.columnid_civilite = new global::System.Data.DataColumn("id_civilite", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_civilite);
                this.columnfax = new global::System.Data.DataColumn("fax", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnfax);
                this.columnpager = new global::System.Data.DataColumn("pager", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnpager);
                this.columndate_naissance = new global::System.Data.DataColumn("date_naissance", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_naissance);
                this.columnid_nationalite = new global::System.Data.DataColumn("id_nationalite", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_nationalite);
                this.columnnom_assistant = new global::System.Data.DataColumn("nom_assistant", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnom_assistant);
                this.columnprenom_assistant = new global::System.Data.DataColumn("prenom_assistant", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnprenom_assistant);
                this.columnmemo_titre = new global::System.Data.DataColumn("memo_titre", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmemo_titre);
                this.columndate_consultation = new global::System.Data.DataColumn("date_consultation", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_consultation);
                this.columnid_env = new global::System.Data.DataColumn("id_env", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
                this.columnid_user_creation = new global::System.Data.DataColumn("id_user_creation", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_creation);
                this.columnid_user_modif = new global::System.Data.DataColumn("id_user_modif", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_modif);
                this.columndate_creation = new global::System.Data.DataColumn("date_creation", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_creation);
                this.columndate_modif = new global::System.Data.DataColumn("date_modif", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_modif);
                this.columncontact_uid = new global::System.Data.DataColumn("contact_uid", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncontact_uid);
                this.columnsync_date_modif = new global::System.Data.DataColumn("sync_date_modif", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_date_modif);
                this.columnannule = new global::System.Data.DataColumn("annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannule);
                this.columnemail_perso = new global::System.Data.DataColumn("email_perso", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnemail_perso);
                this.columnemail_pro = new global::System.Data.DataColumn("email_pro", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnemail_pro);
                this.columnfavori = new global::System.Data.DataColumn("favori", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnfavori);
                this.columnid_contact = new global::System.Data.DataColumn("id_contact", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_contact);
                this.columnid_etablissement = new global::System.Data.DataColumn("id_etablissement", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_etablissement);
                this.columnid_societe = new global::System.Data.DataColumn("id_societe", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_societe);
                this.columnnom = new global::System.Data.DataColumn("nom", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnom);
                this.columnportable_perso = new global::System.Data.DataColumn("portable_perso", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnportable_perso);
                this.columnportable_pro = new global::System.Data.DataColumn("portable_pro", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnportable_pro);
                this.columnprenom = new global::System.Data.DataColumn("prenom", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnprenom);
                this.columnprincipal = new global::System.Data.DataColumn("principal", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnprincipal);
                this.columnprincipal_etablis = new global::System.Data.DataColumn("principal_etablis", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnprincipal_etablis);
                this.columnsoundex = new global::System.Data.DataColumn("soundex", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsoundex);
                this.columntelephone_1 = new global::System.Data.DataColumn("telephone_1", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columntelephone_1);
                this.columntelephone_2 = new global::System.Data.DataColumn("telephone_2", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columntelephone_2);
                this.columntelephone_perso = new global::System.Data.DataColumn("telephone_perso", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columntelephone_perso);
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
            public short id_service {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_contact.id_serviceColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_service\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.id_serviceColumn] = value;
                }
            }
            
            public bool Isemail_proNull() {
                return this.IsNull(this.tablecrmd_contact.email_proColumn);
            }
            
            public bool Isemail_persoNull() {
                return this.IsNull(this.tablecrmd_contact.email_persoColumn);
            }
            

            public string contact_uid {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_contact.contact_uidColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'contact_uid\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.contact_uidColumn] = value;
                }
            }

            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_contact.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.id_envColumn] = value;
                }
            }
            
            private crmd_contactDataTable tablecrmd_contact;
            
            internal crmd_contactRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_contact = ((crmd_contactDataTable)(this.Table));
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
            
            public string email_perso {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_contact.email_persoColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'email_perso\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.email_persoColumn] = value;
                }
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
            
            public string nom {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_contact.nomColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'nom\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.nomColumn] = value;
                }
            }
            
            public string portable_perso {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_contact.portable_persoColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'portable_perso\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.portable_persoColumn] = value;
                }
            }
            
            public string portable_pro {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_contact.portable_proColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'portable_pro\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.portable_proColumn] = value;
                }
            }
            
            public string prenom {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_contact.prenomColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'prenom\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.prenomColumn] = value;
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
            
            public string principal_etablis {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_contact.principal_etablisColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'principal_etablis\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.principal_etablisColumn] = value;
                }
            }
            
            public string soundex {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_contact.soundexColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'soundex\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.soundexColumn] = value;
                }
            }
            
            public string telephone_1 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_contact.telephone_1Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'telephone_1\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.telephone_1Column] = value;
                }
            }
            
            public string telephone_2 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_contact.telephone_2Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'telephone_2\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.telephone_2Column] = value;
                }
            }
            
            public string telephone_perso {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_contact.telephone_persoColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'telephone_perso\' in table \'crmd_contact\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_contact.telephone_persoColumn] = value;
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
