#pragma warning disable 1591
// Generated from the parts' uses of dsPersonne.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsPersonne")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsPersonne : global::System.Data.DataSet {
        
        private crmp_groupe_userDataTable tablecrmp_groupe_user;
        
        private crmp_groupe_user_detDataTable tablecrmp_groupe_user_det;
        
        private dtPersonneDataTable tabledtPersonne;
        
        public dsPersonne() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_groupe_userDataTable crmp_groupe_user {
            get {
                return this.tablecrmp_groupe_user;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_groupe_user_detDataTable crmp_groupe_user_det {
            get {
                return this.tablecrmp_groupe_user_det;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public dtPersonneDataTable dtPersonne {
            get {
                return this.tabledtPersonne;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsPersonne cln = ((dsPersonne)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmp_groupe_user = ((crmp_groupe_userDataTable)(base.Tables["crmp_groupe_user"]));
            if ((this.tablecrmp_groupe_user != null)) {
                this.tablecrmp_groupe_user.InitVars();
            }
            this.tablecrmp_groupe_user_det = ((crmp_groupe_user_detDataTable)(base.Tables["crmp_groupe_user_det"]));
            if ((this.tablecrmp_groupe_user_det != null)) {
                this.tablecrmp_groupe_user_det.InitVars();
            }
            this.tabledtPersonne = ((dtPersonneDataTable)(base.Tables["dtPersonne"]));
            if ((this.tabledtPersonne != null)) {
                this.tabledtPersonne.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsPersonne";
            this.EnforceConstraints = true;
            this.tablecrmp_groupe_user = new crmp_groupe_userDataTable();
            base.Tables.Add(this.tablecrmp_groupe_user);
            this.tablecrmp_groupe_user_det = new crmp_groupe_user_detDataTable();
            base.Tables.Add(this.tablecrmp_groupe_user_det);
            this.tabledtPersonne = new dtPersonneDataTable();
            base.Tables.Add(this.tabledtPersonne);
        }
        
        public delegate void crmp_groupe_userRowChangeEventHandler(object sender, crmp_groupe_userRowChangeEvent e);
        
        public delegate void crmp_groupe_user_detRowChangeEventHandler(object sender, crmp_groupe_user_detRowChangeEvent e);
        
        public delegate void dtPersonneRowChangeEventHandler(object sender, dtPersonneRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmp_groupe_userDataTable : global::System.Data.TypedTableBase<crmp_groupe_userRow> {
            
            public crmp_groupe_userDataTable() {
                this.TableName = "crmp_groupe_user";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmp_groupe_userRow this[int index] {
                get {
                    return ((crmp_groupe_userRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_groupe_userRow(crmp_groupe_userRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_groupe_userRow Newcrmp_groupe_userRow() {
                return ((crmp_groupe_userRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_groupe_userDataTable cln = ((crmp_groupe_userDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_groupe_userDataTable();
            }
            
            internal void InitVars() {
            }
            
            private void InitClass() {
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmp_groupe_userRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_groupe_userRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmp_groupe_userRow : global::System.Data.DataRow {
            
            private crmp_groupe_userDataTable tablecrmp_groupe_user;
            
            internal crmp_groupe_userRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_groupe_user = ((crmp_groupe_userDataTable)(this.Table));
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmp_groupe_userRowChangeEvent : global::System.EventArgs {
            
            private crmp_groupe_userRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmp_groupe_userRowChangeEvent(crmp_groupe_userRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmp_groupe_userRow Row {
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
        public partial class crmp_groupe_user_detDataTable : global::System.Data.TypedTableBase<crmp_groupe_user_detRow> {
            
            public crmp_groupe_user_detDataTable() {
                this.TableName = "crmp_groupe_user_det";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmp_groupe_user_detRow this[int index] {
                get {
                    return ((crmp_groupe_user_detRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_groupe_user_detRow(crmp_groupe_user_detRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_groupe_user_detRow Newcrmp_groupe_user_detRow() {
                return ((crmp_groupe_user_detRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_groupe_user_detDataTable cln = ((crmp_groupe_user_detDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_groupe_user_detDataTable();
            }
            
            internal void InitVars() {
            }
            
            private void InitClass() {
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmp_groupe_user_detRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_groupe_user_detRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmp_groupe_user_detRow : global::System.Data.DataRow {
            
            private crmp_groupe_user_detDataTable tablecrmp_groupe_user_det;
            
            internal crmp_groupe_user_detRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_groupe_user_det = ((crmp_groupe_user_detDataTable)(this.Table));
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmp_groupe_user_detRowChangeEvent : global::System.EventArgs {
            
            private crmp_groupe_user_detRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmp_groupe_user_detRowChangeEvent(crmp_groupe_user_detRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmp_groupe_user_detRow Row {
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
        public partial class dtPersonneDataTable : global::System.Data.TypedTableBase<dtPersonneRow> {
            
            private global::System.Data.DataColumn columnId_Mailbox;
            
            private global::System.Data.DataColumn columnemail;
            
            private global::System.Data.DataColumn columnemail2;
            
            private global::System.Data.DataColumn columnid_enreg;
            
            private global::System.Data.DataColumn columnid_groupe_societe;
            
            private global::System.Data.DataColumn columnid_societe;
            
            private global::System.Data.DataColumn columnid_table;
            
            private global::System.Data.DataColumn columnlib_societe;
            
            private global::System.Data.DataColumn columnnom_prenom;
            
            private global::System.Data.DataColumn columninitiales;
            
            private global::System.Data.DataColumn columnnum_ordre;
            
            private global::System.Data.DataColumn columnselected;
            
            private global::System.Data.DataColumn columnselected_origin;
            
            public dtPersonneDataTable() {
                this.TableName = "dtPersonne";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn Id_MailboxColumn {
                get {
                    return this.columnId_Mailbox;
                }
            }
            
            public global::System.Data.DataColumn emailColumn {
                get {
                    return this.columnemail;
                }
            }
            
            public global::System.Data.DataColumn email2Column {
                get {
                    return this.columnemail2;
                }
            }
            
            public global::System.Data.DataColumn id_enregColumn {
                get {
                    return this.columnid_enreg;
                }
            }
            
            public global::System.Data.DataColumn id_groupe_societeColumn {
                get {
                    return this.columnid_groupe_societe;
                }
            }
            
            public global::System.Data.DataColumn id_societeColumn {
                get {
                    return this.columnid_societe;
                }
            }
            
            public global::System.Data.DataColumn id_tableColumn {
                get {
                    return this.columnid_table;
                }
            }
            
            public global::System.Data.DataColumn lib_societeColumn {
                get {
                    return this.columnlib_societe;
                }
            }
            
            public global::System.Data.DataColumn nom_prenomColumn {
                get {
                    return this.columnnom_prenom;
                }
            }
            
            public global::System.Data.DataColumn initialesColumn {
                get {
                    return this.columninitiales;
                }
            }
            
            public global::System.Data.DataColumn num_ordreColumn {
                get {
                    return this.columnnum_ordre;
                }
            }
            
            public global::System.Data.DataColumn selectedColumn {
                get {
                    return this.columnselected;
                }
            }
            
            public global::System.Data.DataColumn selected_originColumn {
                get {
                    return this.columnselected_origin;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public dtPersonneRow this[int index] {
                get {
                    return ((dtPersonneRow)(this.Rows[index]));
                }
            }
            
            public void AdddtPersonneRow(dtPersonneRow row) {
                this.Rows.Add(row);
            }
            
            public dtPersonneRow NewdtPersonneRow() {
                return ((dtPersonneRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                dtPersonneDataTable cln = ((dtPersonneDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new dtPersonneDataTable();
            }
            
            internal void InitVars() {
                this.columnId_Mailbox = base.Columns["Id_Mailbox"];
                this.columnemail = base.Columns["email"];
                this.columnemail2 = base.Columns["email2"];
                this.columnid_enreg = base.Columns["id_enreg"];
                this.columnid_groupe_societe = base.Columns["id_groupe_societe"];
                this.columnid_societe = base.Columns["id_societe"];
                this.columnid_table = base.Columns["id_table"];
                this.columnlib_societe = base.Columns["lib_societe"];
                this.columnnom_prenom = base.Columns["nom_prenom"];
                this.columninitiales = base.Columns["initiales"];
                this.columnnum_ordre = base.Columns["num_ordre"];
                this.columnselected = base.Columns["selected"];
                this.columnselected_origin = base.Columns["selected_origin"];
            }
            
            private void InitClass() {
                this.columnId_Mailbox = new global::System.Data.DataColumn("Id_Mailbox", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnId_Mailbox);
                this.columnemail = new global::System.Data.DataColumn("email", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnemail);
                this.columnemail2 = new global::System.Data.DataColumn("email2", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnemail2);
                this.columnid_enreg = new global::System.Data.DataColumn("id_enreg", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_enreg);
                this.columnid_groupe_societe = new global::System.Data.DataColumn("id_groupe_societe", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_groupe_societe);
                this.columnid_societe = new global::System.Data.DataColumn("id_societe", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_societe);
                this.columnid_table = new global::System.Data.DataColumn("id_table", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_table);
                this.columnlib_societe = new global::System.Data.DataColumn("lib_societe", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_societe);
                this.columnnom_prenom = new global::System.Data.DataColumn("nom_prenom", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnom_prenom);
                this.columninitiales = new global::System.Data.DataColumn("initiales", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columninitiales);
                this.columnnum_ordre = new global::System.Data.DataColumn("num_ordre", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnum_ordre);
                this.columnselected = new global::System.Data.DataColumn("selected", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnselected);
                this.columnselected_origin = new global::System.Data.DataColumn("selected_origin", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnselected_origin);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new dtPersonneRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(dtPersonneRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class dtPersonneRow : global::System.Data.DataRow {
            
            private dtPersonneDataTable tabledtPersonne;
            
            internal dtPersonneRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledtPersonne = ((dtPersonneDataTable)(this.Table));
            }
            
            public int Id_Mailbox {
                get {
                    try {
                        return ((int)(this[this.tabledtPersonne.Id_MailboxColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Id_Mailbox\' in table \'dtPersonne\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtPersonne.Id_MailboxColumn] = value;
                }
            }
            
            public string email {
                get {
                    try {
                        return ((string)(this[this.tabledtPersonne.emailColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'email\' in table \'dtPersonne\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtPersonne.emailColumn] = value;
                }
            }
            
            public string email2 {
                get {
                    try {
                        return ((string)(this[this.tabledtPersonne.email2Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'email2\' in table \'dtPersonne\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtPersonne.email2Column] = value;
                }
            }
            
            public int id_enreg {
                get {
                    try {
                        return ((int)(this[this.tabledtPersonne.id_enregColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_enreg\' in table \'dtPersonne\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtPersonne.id_enregColumn] = value;
                }
            }
            
            public int id_groupe_societe {
                get {
                    try {
                        return ((int)(this[this.tabledtPersonne.id_groupe_societeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_groupe_societe\' in table \'dtPersonne\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtPersonne.id_groupe_societeColumn] = value;
                }
            }
            
            public int id_societe {
                get {
                    try {
                        return ((int)(this[this.tabledtPersonne.id_societeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_societe\' in table \'dtPersonne\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtPersonne.id_societeColumn] = value;
                }
            }
            
            public short id_table {
                get {
                    try {
                        return ((short)(this[this.tabledtPersonne.id_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_table\' in table \'dtPersonne\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtPersonne.id_tableColumn] = value;
                }
            }
            
            public string lib_societe {
                get {
                    try {
                        return ((string)(this[this.tabledtPersonne.lib_societeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_societe\' in table \'dtPersonne\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtPersonne.lib_societeColumn] = value;
                }
            }
            
            public string nom_prenom {
                get {
                    try {
                        return ((string)(this[this.tabledtPersonne.nom_prenomColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'nom_prenom\' in table \'dtPersonne\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtPersonne.nom_prenomColumn] = value;
                }
            }
            
            public string initiales {
                get {
                    try {
                        return ((string)(this[this.tabledtPersonne.initialesColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'initiales\' in table \'dtPersonne\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtPersonne.initialesColumn] = value;
                }
            }
            
            public int num_ordre {
                get {
                    try {
                        return ((int)(this[this.tabledtPersonne.num_ordreColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'num_ordre\' in table \'dtPersonne\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtPersonne.num_ordreColumn] = value;
                }
            }
            
            public bool selected {
                get {
                    try {
                        return ((bool)(this[this.tabledtPersonne.selectedColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'selected\' in table \'dtPersonne\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtPersonne.selectedColumn] = value;
                }
            }
            
            public bool selected_origin {
                get {
                    try {
                        return ((bool)(this[this.tabledtPersonne.selected_originColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'selected_origin\' in table \'dtPersonne\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtPersonne.selected_originColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class dtPersonneRowChangeEvent : global::System.EventArgs {
            
            private dtPersonneRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public dtPersonneRowChangeEvent(dtPersonneRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public dtPersonneRow Row {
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
