#pragma warning disable 1591
// Generated from the parts' uses of dsUser1.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsUser1")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsUser1 : global::System.Data.DataSet {
        
        private crmp_userDataTable tablecrmp_user;
        
        public dsUser1() {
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
        
        public override global::System.Data.DataSet Clone() {
            dsUser1 cln = ((dsUser1)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmp_user = ((crmp_userDataTable)(base.Tables["crmp_user"]));
            if ((this.tablecrmp_user != null)) {
                this.tablecrmp_user.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsUser1";
            this.EnforceConstraints = true;
            this.tablecrmp_user = new crmp_userDataTable();
            base.Tables.Add(this.tablecrmp_user);
        }
        
        public delegate void crmp_userRowChangeEventHandler(object sender, crmp_userRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmp_userDataTable : global::System.Data.TypedTableBase<crmp_userRow> {

            private global::System.Data.DataColumn columnemail;

            public global::System.Data.DataColumn emailColumn {
                get {
                    return this.columnemail;
                }
            }
            
            private global::System.Data.DataColumn columnid_user;
            
            private global::System.Data.DataColumn columnnom_prenom_user;
            
            private global::System.Data.DataColumn columnactif;
            
            public crmp_userDataTable() {
                this.TableName = "crmp_user";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_userColumn {
                get {
                    return this.columnid_user;
                }
            }
            
            public global::System.Data.DataColumn nom_prenom_userColumn {
                get {
                    return this.columnnom_prenom_user;
                }
            }
            
            public global::System.Data.DataColumn actifColumn {
                get {
                    return this.columnactif;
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
            
            public crmp_userRow FindByid_user(short id_user) {
                return ((crmp_userRow)(this.Rows.Find(new object[] {
                            id_user})));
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
                this.columnid_user = base.Columns["id_user"];
                this.columnnom_prenom_user = base.Columns["nom_prenom_user"];
                this.columnactif = base.Columns["actif"];
                this.columnemail = base.Columns["email"];
            }
            
            private void InitClass() {
                this.columnid_user = new global::System.Data.DataColumn("id_user", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user);
                this.columnnom_prenom_user = new global::System.Data.DataColumn("nom_prenom_user", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnom_prenom_user);
                this.columnactif = new global::System.Data.DataColumn("actif", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnactif);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnid_user}, true));
                this.columnid_user.AllowDBNull = false;
                this.columnemail = new global::System.Data.DataColumn("email", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnemail);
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
            
            private crmp_userDataTable tablecrmp_user;
            
            internal crmp_userRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_user = ((crmp_userDataTable)(this.Table));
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
            
            public string nom_prenom_user {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_user.nom_prenom_userColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'nom_prenom_user\' in table \'crmp_user\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_user.nom_prenom_userColumn] = value;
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
        
    }
}
#pragma warning restore 1591
