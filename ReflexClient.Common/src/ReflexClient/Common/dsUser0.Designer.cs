#pragma warning disable 1591
// Generated from the parts' uses of dsUser0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsUser0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsUser0 : global::System.Data.DataSet {
        
        private crmp_userDataTable tablecrmp_user;
        
        private crmp_user_partDataTable tablecrmp_user_part;
        
        public dsUser0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_userDataTable crmp_user {
            get {
                return this.tablecrmp_user;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_user_partDataTable crmp_user_part {
            get {
                return this.tablecrmp_user_part;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsUser0 cln = ((dsUser0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmp_user = ((crmp_userDataTable)(base.Tables["crmp_user"]));
            if ((this.tablecrmp_user != null)) {
                this.tablecrmp_user.InitVars();
            }
            this.tablecrmp_user_part = ((crmp_user_partDataTable)(base.Tables["crmp_user_part"]));
            if ((this.tablecrmp_user_part != null)) {
                this.tablecrmp_user_part.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsUser0";
            this.EnforceConstraints = true;
            this.tablecrmp_user = new crmp_userDataTable();
            base.Tables.Add(this.tablecrmp_user);
            this.tablecrmp_user_part = new crmp_user_partDataTable();
            base.Tables.Add(this.tablecrmp_user_part);
        }
        
        public delegate void crmp_userRowChangeEventHandler(object sender, crmp_userRowChangeEvent e);
        
        public delegate void crmp_user_partRowChangeEventHandler(object sender, crmp_user_partRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmp_userDataTable : global::System.Data.TypedTableBase<crmp_userRow> {
            
            private global::System.Data.DataColumn columndate_modif;
            
            private global::System.Data.DataColumn columnactif;
            
            private global::System.Data.DataColumn columndate_maj_password;
            
            private global::System.Data.DataColumn columnemail;
            
            private global::System.Data.DataColumn columnid_commercial;
            
            private global::System.Data.DataColumn columnid_env;
            
            private global::System.Data.DataColumn columnid_profil;
            
            private global::System.Data.DataColumn columnid_rest_etablis;
            
            private global::System.Data.DataColumn columnid_rest_societe;
            
            private global::System.Data.DataColumn columnid_user;
            
            private global::System.Data.DataColumn columnlogin;
            
            private global::System.Data.DataColumn columnnom;
            
            private global::System.Data.DataColumn columnpassword;
            
            private global::System.Data.DataColumn columnprenom;
            
            private global::System.Data.DataColumn columnroles;
            
            private global::System.Data.DataColumn columnroles_confidentiel;
            
            private global::System.Data.DataColumn columnroles_cube;
            
            private global::System.Data.DataColumn columntelephone;
            
            public crmp_userDataTable() {
                this.TableName = "crmp_user";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn actifColumn {
                get {
                    return this.columnactif;
                }
            }
            
            public global::System.Data.DataColumn date_maj_passwordColumn {
                get {
                    return this.columndate_maj_password;
                }
            }
            
            public global::System.Data.DataColumn emailColumn {
                get {
                    return this.columnemail;
                }
            }
            
            public global::System.Data.DataColumn id_commercialColumn {
                get {
                    return this.columnid_commercial;
                }
            }
            
            public global::System.Data.DataColumn id_envColumn {
                get {
                    return this.columnid_env;
                }
            }
            
            public global::System.Data.DataColumn id_profilColumn {
                get {
                    return this.columnid_profil;
                }
            }
            
            public global::System.Data.DataColumn id_rest_etablisColumn {
                get {
                    return this.columnid_rest_etablis;
                }
            }
            
            public global::System.Data.DataColumn id_rest_societeColumn {
                get {
                    return this.columnid_rest_societe;
                }
            }
            
            public global::System.Data.DataColumn id_userColumn {
                get {
                    return this.columnid_user;
                }
            }
            
            public global::System.Data.DataColumn loginColumn {
                get {
                    return this.columnlogin;
                }
            }
            
            public global::System.Data.DataColumn nomColumn {
                get {
                    return this.columnnom;
                }
            }
            
            public global::System.Data.DataColumn passwordColumn {
                get {
                    return this.columnpassword;
                }
            }
            
            public global::System.Data.DataColumn prenomColumn {
                get {
                    return this.columnprenom;
                }
            }
            
            public global::System.Data.DataColumn rolesColumn {
                get {
                    return this.columnroles;
                }
            }
            
            public global::System.Data.DataColumn roles_confidentielColumn {
                get {
                    return this.columnroles_confidentiel;
                }
            }
            
            public global::System.Data.DataColumn roles_cubeColumn {
                get {
                    return this.columnroles_cube;
                }
            }
            
            public global::System.Data.DataColumn telephoneColumn {
                get {
                    return this.columntelephone;
                }
            }
            
            public global::System.Data.DataColumn date_modifColumn {
                get {
                    return this.columndate_modif;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmp_userRow this[int index] {
                get {
                    return ((crmp_userRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_userRow(crmp_userRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_userRow Newcrmp_userRow() {
                return ((crmp_userRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_userDataTable cln = ((crmp_userDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_userDataTable();
            }
            
            internal void InitVars() {
                this.columndate_modif = base.Columns["date_modif"];
                this.columnactif = base.Columns["actif"];
                this.columndate_maj_password = base.Columns["date_maj_password"];
                this.columnemail = base.Columns["email"];
                this.columnid_commercial = base.Columns["id_commercial"];
                this.columnid_env = base.Columns["id_env"];
                this.columnid_profil = base.Columns["id_profil"];
                this.columnid_rest_etablis = base.Columns["id_rest_etablis"];
                this.columnid_rest_societe = base.Columns["id_rest_societe"];
                this.columnid_user = base.Columns["id_user"];
                this.columnlogin = base.Columns["login"];
                this.columnnom = base.Columns["nom"];
                this.columnpassword = base.Columns["password"];
                this.columnprenom = base.Columns["prenom"];
                this.columnroles = base.Columns["roles"];
                this.columnroles_confidentiel = base.Columns["roles_confidentiel"];
                this.columnroles_cube = base.Columns["roles_cube"];
                this.columntelephone = base.Columns["telephone"];
            }
            
            private void InitClass() {
                this.columndate_modif = new global::System.Data.DataColumn("date_modif", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_modif);
                this.columnactif = new global::System.Data.DataColumn("actif", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnactif);
                this.columndate_maj_password = new global::System.Data.DataColumn("date_maj_password", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_maj_password);
                this.columnemail = new global::System.Data.DataColumn("email", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnemail);
                this.columnid_commercial = new global::System.Data.DataColumn("id_commercial", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_commercial);
                this.columnid_env = new global::System.Data.DataColumn("id_env", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
                this.columnid_profil = new global::System.Data.DataColumn("id_profil", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_profil);
                this.columnid_rest_etablis = new global::System.Data.DataColumn("id_rest_etablis", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_rest_etablis);
                this.columnid_rest_societe = new global::System.Data.DataColumn("id_rest_societe", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_rest_societe);
                this.columnid_user = new global::System.Data.DataColumn("id_user", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user);
                this.columnlogin = new global::System.Data.DataColumn("login", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlogin);
                this.columnnom = new global::System.Data.DataColumn("nom", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnom);
                this.columnpassword = new global::System.Data.DataColumn("password", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnpassword);
                this.columnprenom = new global::System.Data.DataColumn("prenom", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnprenom);
                this.columnroles = new global::System.Data.DataColumn("roles", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnroles);
                this.columnroles_confidentiel = new global::System.Data.DataColumn("roles_confidentiel", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnroles_confidentiel);
                this.columnroles_cube = new global::System.Data.DataColumn("roles_cube", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnroles_cube);
                this.columntelephone = new global::System.Data.DataColumn("telephone", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columntelephone);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmp_userRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_userRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmp_userRow : global::System.Data.DataRow {
            
            private crmp_userDataTable tablecrmp_user;
            
            internal crmp_userRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_user = ((crmp_userDataTable)(this.Table));
            }
            
            public global::System.DateTime date_modif {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmp_user.date_modifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_modif\' in table \'crmp_user\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_user.date_modifColumn] = value;
                }
            }
            
            public bool actif {
                get {
                    try {
                        return ((bool)(this[this.tablecrmp_user.actifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'actif\' in table \'crmp_user\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_user.actifColumn] = value;
                }
            }
            
            public global::System.DateTime date_maj_password {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmp_user.date_maj_passwordColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_maj_password\' in table \'crmp_user\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_user.date_maj_passwordColumn] = value;
                }
            }
            
            public string email {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_user.emailColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'email\' in table \'crmp_user\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_user.emailColumn] = value;
                }
            }
            
            public int id_commercial {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_user.id_commercialColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_commercial\' in table \'crmp_user\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_user.id_commercialColumn] = value;
                }
            }
            
            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmp_user.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmp_user\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_user.id_envColumn] = value;
                }
            }
            
            public int id_profil {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_user.id_profilColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_profil\' in table \'crmp_user\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_user.id_profilColumn] = value;
                }
            }
            
            public int id_rest_etablis {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_user.id_rest_etablisColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_rest_etablis\' in table \'crmp_user\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_user.id_rest_etablisColumn] = value;
                }
            }
            
            public int id_rest_societe {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_user.id_rest_societeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_rest_societe\' in table \'crmp_user\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_user.id_rest_societeColumn] = value;
                }
            }
            
            public short id_user {
                get {
                    try {
                        return ((short)(this[this.tablecrmp_user.id_userColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user\' in table \'crmp_user\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_user.id_userColumn] = value;
                }
            }
            
            public string login {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_user.loginColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'login\' in table \'crmp_user\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_user.loginColumn] = value;
                }
            }
            
            public string nom {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_user.nomColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'nom\' in table \'crmp_user\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_user.nomColumn] = value;
                }
            }
            
            public string password {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_user.passwordColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'password\' in table \'crmp_user\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_user.passwordColumn] = value;
                }
            }
            
            public string prenom {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_user.prenomColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'prenom\' in table \'crmp_user\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_user.prenomColumn] = value;
                }
            }
            
            public string roles {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_user.rolesColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'roles\' in table \'crmp_user\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_user.rolesColumn] = value;
                }
            }
            
            public string roles_confidentiel {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_user.roles_confidentielColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'roles_confidentiel\' in table \'crmp_user\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_user.roles_confidentielColumn] = value;
                }
            }
            
            public string roles_cube {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_user.roles_cubeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'roles_cube\' in table \'crmp_user\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_user.roles_cubeColumn] = value;
                }
            }
            
            public string telephone {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_user.telephoneColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'telephone\' in table \'crmp_user\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_user.telephoneColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmp_userRowChangeEvent : global::System.EventArgs {
            
            private crmp_userRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmp_userRowChangeEvent(crmp_userRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmp_userRow Row {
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
        public partial class crmp_user_partDataTable : global::System.Data.TypedTableBase<crmp_user_partRow> {
            
            private global::System.Data.DataColumn columnid_enreg;
            
            private global::System.Data.DataColumn columnid_module;
            
            private global::System.Data.DataColumn columnid_table;
            
            private global::System.Data.DataColumn columnid_user;
            
            public crmp_user_partDataTable() {
                this.TableName = "crmp_user_part";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_enregColumn {
                get {
                    return this.columnid_enreg;
                }
            }
            
            public global::System.Data.DataColumn id_moduleColumn {
                get {
                    return this.columnid_module;
                }
            }
            
            public global::System.Data.DataColumn id_tableColumn {
                get {
                    return this.columnid_table;
                }
            }
            
            public global::System.Data.DataColumn id_userColumn {
                get {
                    return this.columnid_user;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmp_user_partRow this[int index] {
                get {
                    return ((crmp_user_partRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_user_partRow(crmp_user_partRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_user_partRow Newcrmp_user_partRow() {
                return ((crmp_user_partRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_user_partDataTable cln = ((crmp_user_partDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_user_partDataTable();
            }
            
            internal void InitVars() {
                this.columnid_enreg = base.Columns["id_enreg"];
                this.columnid_module = base.Columns["id_module"];
                this.columnid_table = base.Columns["id_table"];
                this.columnid_user = base.Columns["id_user"];
            }
            
            private void InitClass() {
                this.columnid_enreg = new global::System.Data.DataColumn("id_enreg", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_enreg);
                this.columnid_module = new global::System.Data.DataColumn("id_module", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_module);
                this.columnid_table = new global::System.Data.DataColumn("id_table", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_table);
                this.columnid_user = new global::System.Data.DataColumn("id_user", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmp_user_partRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_user_partRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmp_user_partRow : global::System.Data.DataRow {
            
            private crmp_user_partDataTable tablecrmp_user_part;
            
            internal crmp_user_partRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_user_part = ((crmp_user_partDataTable)(this.Table));
            }
            
            public int id_enreg {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_user_part.id_enregColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_enreg\' in table \'crmp_user_part\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_user_part.id_enregColumn] = value;
                }
            }
            
            public byte id_module {
                get {
                    try {
                        return ((byte)(this[this.tablecrmp_user_part.id_moduleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_module\' in table \'crmp_user_part\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_user_part.id_moduleColumn] = value;
                }
            }
            
            public short id_table {
                get {
                    try {
                        return ((short)(this[this.tablecrmp_user_part.id_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_table\' in table \'crmp_user_part\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_user_part.id_tableColumn] = value;
                }
            }
            
            public short id_user {
                get {
                    try {
                        return ((short)(this[this.tablecrmp_user_part.id_userColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user\' in table \'crmp_user_part\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_user_part.id_userColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmp_user_partRowChangeEvent : global::System.EventArgs {
            
            private crmp_user_partRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmp_user_partRowChangeEvent(crmp_user_partRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmp_user_partRow Row {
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
