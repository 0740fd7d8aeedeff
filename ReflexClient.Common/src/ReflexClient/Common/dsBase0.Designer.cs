#pragma warning disable 1591
// Generated from the parts' uses of dsBase0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsBase0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsBase0 : global::System.Data.DataSet {
        
        private crmx_baseDataTable tablecrmx_base;
        
        public dsBase0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmx_baseDataTable crmx_base {
            get {
                return this.tablecrmx_base;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsBase0 cln = ((dsBase0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmx_base = ((crmx_baseDataTable)(base.Tables["crmx_base"]));
            if ((this.tablecrmx_base != null)) {
                this.tablecrmx_base.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsBase0";
            this.EnforceConstraints = true;
            this.tablecrmx_base = new crmx_baseDataTable();
            base.Tables.Add(this.tablecrmx_base);
        }
        
        public delegate void crmx_baseRowChangeEventHandler(object sender, crmx_baseRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmx_baseDataTable : global::System.Data.TypedTableBase<crmx_baseRow> {
            
            private global::System.Data.DataColumn columnactif;
            
            private global::System.Data.DataColumn columndatabasename;
            
            private global::System.Data.DataColumn columndatasourcename;
            
            private global::System.Data.DataColumn columndate_dern_sync_cube;
            
            private global::System.Data.DataColumn columndrivername;
            
            private global::System.Data.DataColumn columnhost_sync_cube;
            
            private global::System.Data.DataColumn columnid_base;
            
            private global::System.Data.DataColumn columnid_session_sync;
            
            private global::System.Data.DataColumn columnlogin;
            
            private global::System.Data.DataColumn columnnom_base;
            
            private global::System.Data.DataColumn columnnom_machine;
            
            private global::System.Data.DataColumn columnnom_proprietaire;
            
            private global::System.Data.DataColumn columnnum_version_rfx;
            
            private global::System.Data.DataColumn columnpassword;
            
            private global::System.Data.DataColumn columnsync_a_distance;
            
            private global::System.Data.DataColumn columntype_client;
            
            private global::System.Data.DataColumn columntype_moteur;
            
            public crmx_baseDataTable() {
                this.TableName = "crmx_base";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn actifColumn {
                get {
                    return this.columnactif;
                }
            }
            
            public global::System.Data.DataColumn databasenameColumn {
                get {
                    return this.columndatabasename;
                }
            }
            
            public global::System.Data.DataColumn datasourcenameColumn {
                get {
                    return this.columndatasourcename;
                }
            }
            
            public global::System.Data.DataColumn date_dern_sync_cubeColumn {
                get {
                    return this.columndate_dern_sync_cube;
                }
            }
            
            public global::System.Data.DataColumn drivernameColumn {
                get {
                    return this.columndrivername;
                }
            }
            
            public global::System.Data.DataColumn host_sync_cubeColumn {
                get {
                    return this.columnhost_sync_cube;
                }
            }
            
            public global::System.Data.DataColumn id_baseColumn {
                get {
                    return this.columnid_base;
                }
            }
            
            public global::System.Data.DataColumn id_session_syncColumn {
                get {
                    return this.columnid_session_sync;
                }
            }
            
            public global::System.Data.DataColumn loginColumn {
                get {
                    return this.columnlogin;
                }
            }
            
            public global::System.Data.DataColumn nom_baseColumn {
                get {
                    return this.columnnom_base;
                }
            }
            
            public global::System.Data.DataColumn nom_machineColumn {
                get {
                    return this.columnnom_machine;
                }
            }
            
            public global::System.Data.DataColumn nom_proprietaireColumn {
                get {
                    return this.columnnom_proprietaire;
                }
            }
            
            public global::System.Data.DataColumn num_version_rfxColumn {
                get {
                    return this.columnnum_version_rfx;
                }
            }
            
            public global::System.Data.DataColumn passwordColumn {
                get {
                    return this.columnpassword;
                }
            }
            
            public global::System.Data.DataColumn sync_a_distanceColumn {
                get {
                    return this.columnsync_a_distance;
                }
            }
            
            public global::System.Data.DataColumn type_clientColumn {
                get {
                    return this.columntype_client;
                }
            }
            
            public global::System.Data.DataColumn type_moteurColumn {
                get {
                    return this.columntype_moteur;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmx_baseRow this[int index] {
                get {
                    return ((crmx_baseRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmx_baseRow(crmx_baseRow row) {
                this.Rows.Add(row);
            }
            
            public crmx_baseRow Newcrmx_baseRow() {
                return ((crmx_baseRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmx_baseDataTable cln = ((crmx_baseDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmx_baseDataTable();
            }
            
            internal void InitVars() {
                this.columnactif = base.Columns["actif"];
                this.columndatabasename = base.Columns["databasename"];
                this.columndatasourcename = base.Columns["datasourcename"];
                this.columndate_dern_sync_cube = base.Columns["date_dern_sync_cube"];
                this.columndrivername = base.Columns["drivername"];
                this.columnhost_sync_cube = base.Columns["host_sync_cube"];
                this.columnid_base = base.Columns["id_base"];
                this.columnid_session_sync = base.Columns["id_session_sync"];
                this.columnlogin = base.Columns["login"];
                this.columnnom_base = base.Columns["nom_base"];
                this.columnnom_machine = base.Columns["nom_machine"];
                this.columnnom_proprietaire = base.Columns["nom_proprietaire"];
                this.columnnum_version_rfx = base.Columns["num_version_rfx"];
                this.columnpassword = base.Columns["password"];
                this.columnsync_a_distance = base.Columns["sync_a_distance"];
                this.columntype_client = base.Columns["type_client"];
                this.columntype_moteur = base.Columns["type_moteur"];
            }
            
            private void InitClass() {
                this.columnactif = new global::System.Data.DataColumn("actif", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnactif);
                this.columndatabasename = new global::System.Data.DataColumn("databasename", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndatabasename);
                this.columndatasourcename = new global::System.Data.DataColumn("datasourcename", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndatasourcename);
                this.columndate_dern_sync_cube = new global::System.Data.DataColumn("date_dern_sync_cube", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_dern_sync_cube);
                this.columndrivername = new global::System.Data.DataColumn("drivername", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndrivername);
                this.columnhost_sync_cube = new global::System.Data.DataColumn("host_sync_cube", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnhost_sync_cube);
                this.columnid_base = new global::System.Data.DataColumn("id_base", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_base);
                this.columnid_session_sync = new global::System.Data.DataColumn("id_session_sync", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_session_sync);
                this.columnlogin = new global::System.Data.DataColumn("login", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlogin);
                this.columnnom_base = new global::System.Data.DataColumn("nom_base", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnom_base);
                this.columnnom_machine = new global::System.Data.DataColumn("nom_machine", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnom_machine);
                this.columnnom_proprietaire = new global::System.Data.DataColumn("nom_proprietaire", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnom_proprietaire);
                this.columnnum_version_rfx = new global::System.Data.DataColumn("num_version_rfx", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnum_version_rfx);
                this.columnpassword = new global::System.Data.DataColumn("password", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnpassword);
                this.columnsync_a_distance = new global::System.Data.DataColumn("sync_a_distance", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsync_a_distance);
                this.columntype_client = new global::System.Data.DataColumn("type_client", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columntype_client);
                this.columntype_moteur = new global::System.Data.DataColumn("type_moteur", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columntype_moteur);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmx_baseRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmx_baseRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmx_baseRow : global::System.Data.DataRow {
            
            private crmx_baseDataTable tablecrmx_base;
            
            internal crmx_baseRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmx_base = ((crmx_baseDataTable)(this.Table));
            }
            
            /// <summary>Informations de connexion de la base décrite par la ligne.</summary>
            public claDataBaseInfo ToDataBaseInfo() {
                claDataBaseInfo info = new claDataBaseInfo();
                info.Moteur = this.Valeur(this.tablecrmx_base.type_moteurColumn);
                info.DataSourceName = this.Valeur(this.tablecrmx_base.datasourcenameColumn);
                info.DataBaseName = this.Valeur(this.tablecrmx_base.databasenameColumn);
                info.DriverName = this.Valeur(this.tablecrmx_base.drivernameColumn);
                info.Login = this.Valeur(this.tablecrmx_base.loginColumn);
                info.Password = this.Valeur(this.tablecrmx_base.passwordColumn);
                info.Nom_Base = this.Valeur(this.tablecrmx_base.nom_baseColumn);
                return info;
            }
            
            private string Valeur(global::System.Data.DataColumn column) {
                return this.IsNull(column) ? "" : ((string)(this[column]));
            }
            
            public bool actif {
                get {
                    try {
                        return ((bool)(this[this.tablecrmx_base.actifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'actif\' in table \'crmx_base\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_base.actifColumn] = value;
                }
            }
            
            public string databasename {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_base.databasenameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'databasename\' in table \'crmx_base\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_base.databasenameColumn] = value;
                }
            }
            
            public string datasourcename {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_base.datasourcenameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'datasourcename\' in table \'crmx_base\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_base.datasourcenameColumn] = value;
                }
            }
            
            public global::System.DateTime date_dern_sync_cube {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmx_base.date_dern_sync_cubeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_dern_sync_cube\' in table \'crmx_base\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_base.date_dern_sync_cubeColumn] = value;
                }
            }
            
            public string drivername {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_base.drivernameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'drivername\' in table \'crmx_base\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_base.drivernameColumn] = value;
                }
            }
            
            public string host_sync_cube {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_base.host_sync_cubeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'host_sync_cube\' in table \'crmx_base\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_base.host_sync_cubeColumn] = value;
                }
            }
            
            public int id_base {
                get {
                    try {
                        return ((int)(this[this.tablecrmx_base.id_baseColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_base\' in table \'crmx_base\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_base.id_baseColumn] = value;
                }
            }
            
            public int id_session_sync {
                get {
                    try {
                        return ((int)(this[this.tablecrmx_base.id_session_syncColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_session_sync\' in table \'crmx_base\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_base.id_session_syncColumn] = value;
                }
            }
            
            public string login {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_base.loginColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'login\' in table \'crmx_base\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_base.loginColumn] = value;
                }
            }
            
            public string nom_base {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_base.nom_baseColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'nom_base\' in table \'crmx_base\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_base.nom_baseColumn] = value;
                }
            }
            
            public string nom_machine {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_base.nom_machineColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'nom_machine\' in table \'crmx_base\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_base.nom_machineColumn] = value;
                }
            }
            
            public string nom_proprietaire {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_base.nom_proprietaireColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'nom_proprietaire\' in table \'crmx_base\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_base.nom_proprietaireColumn] = value;
                }
            }
            
            public int num_version_rfx {
                get {
                    try {
                        return ((int)(this[this.tablecrmx_base.num_version_rfxColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'num_version_rfx\' in table \'crmx_base\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_base.num_version_rfxColumn] = value;
                }
            }
            
            public string password {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_base.passwordColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'password\' in table \'crmx_base\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_base.passwordColumn] = value;
                }
            }
            
            public string sync_a_distance {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_base.sync_a_distanceColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sync_a_distance\' in table \'crmx_base\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_base.sync_a_distanceColumn] = value;
                }
            }
            
            public string type_client {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_base.type_clientColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'type_client\' in table \'crmx_base\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_base.type_clientColumn] = value;
                }
            }
            
            public string type_moteur {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_base.type_moteurColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'type_moteur\' in table \'crmx_base\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_base.type_moteurColumn] = value;
                }
            }
            
            public bool IsdatabasenameNull() {
                return this.IsNull(this.tablecrmx_base.databasenameColumn);
            }
            
            public bool IsdatasourcenameNull() {
                return this.IsNull(this.tablecrmx_base.datasourcenameColumn);
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmx_baseRowChangeEvent : global::System.EventArgs {
            
            private crmx_baseRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmx_baseRowChangeEvent(crmx_baseRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmx_baseRow Row {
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
