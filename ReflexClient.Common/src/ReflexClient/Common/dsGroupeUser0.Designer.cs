#pragma warning disable 1591
// Generated from the parts' uses of dsGroupeUser0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsGroupeUser0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsGroupeUser0 : global::System.Data.DataSet {
        
        private crmp_groupe_userDataTable tablecrmp_groupe_user;
        
        private crmp_groupe_user_detDataTable tablecrmp_groupe_user_det;
        
        public dsGroupeUser0() {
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
        
        public override global::System.Data.DataSet Clone() {
            dsGroupeUser0 cln = ((dsGroupeUser0)(base.Clone()));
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
        }
        
        private void InitClass() {
            this.DataSetName = "dsGroupeUser0";
            this.EnforceConstraints = true;
            this.tablecrmp_groupe_user = new crmp_groupe_userDataTable();
            base.Tables.Add(this.tablecrmp_groupe_user);
            this.tablecrmp_groupe_user_det = new crmp_groupe_user_detDataTable();
            base.Tables.Add(this.tablecrmp_groupe_user_det);
        }
        
        public delegate void crmp_groupe_userRowChangeEventHandler(object sender, crmp_groupe_userRowChangeEvent e);
        
        public delegate void crmp_groupe_user_detRowChangeEventHandler(object sender, crmp_groupe_user_detRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmp_groupe_userDataTable : global::System.Data.TypedTableBase<crmp_groupe_userRow> {
            
            private global::System.Data.DataColumn columnid_env;
            
            private global::System.Data.DataColumn columnannule;
            
            private global::System.Data.DataColumn columnid_groupe_user;
            
            private global::System.Data.DataColumn columnlib_groupe_user;
            
            public crmp_groupe_userDataTable() {
                this.TableName = "crmp_groupe_user";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_groupe_userColumn {
                get {
                    return this.columnid_groupe_user;
                }
            }
            
            public global::System.Data.DataColumn lib_groupe_userColumn {
                get {
                    return this.columnlib_groupe_user;
                }
            }
            
            public global::System.Data.DataColumn id_envColumn {
                get {
                    return this.columnid_env;
                }
            }
            
            public global::System.Data.DataColumn annuleColumn {
                get {
                    return this.columnannule;
                }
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
                this.columnid_env = base.Columns["id_env"];
                this.columnannule = base.Columns["annule"];
                this.columnid_groupe_user = base.Columns["id_groupe_user"];
                this.columnlib_groupe_user = base.Columns["lib_groupe_user"];
            }
            
            private void InitClass() {
                this.columnid_env = new global::System.Data.DataColumn("id_env", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
                this.columnannule = new global::System.Data.DataColumn("annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannule);
                this.columnid_groupe_user = new global::System.Data.DataColumn("id_groupe_user", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_groupe_user);
                this.columnlib_groupe_user = new global::System.Data.DataColumn("lib_groupe_user", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_groupe_user);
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
            
            public int id_groupe_user {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_groupe_user.id_groupe_userColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_groupe_user\' in table \'crmp_groupe_user\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_groupe_user.id_groupe_userColumn] = value;
                }
            }
            
            public string lib_groupe_user {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_groupe_user.lib_groupe_userColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_groupe_user\' in table \'crmp_groupe_user\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_groupe_user.lib_groupe_userColumn] = value;
                }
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
            
            private global::System.Data.DataColumn columnid_groupe_user_det;
            
            private global::System.Data.DataColumn columnid_groupe_user;
            
            private global::System.Data.DataColumn columnid_user;
            
            public crmp_groupe_user_detDataTable() {
                this.TableName = "crmp_groupe_user_det";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_groupe_user_detColumn {
                get {
                    return this.columnid_groupe_user_det;
                }
            }
            
            public global::System.Data.DataColumn id_groupe_userColumn {
                get {
                    return this.columnid_groupe_user;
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
                this.columnid_groupe_user_det = base.Columns["id_groupe_user_det"];
                this.columnid_groupe_user = base.Columns["id_groupe_user"];
                this.columnid_user = base.Columns["id_user"];
            }
            
            private void InitClass() {
                this.columnid_groupe_user_det = new global::System.Data.DataColumn("id_groupe_user_det", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_groupe_user_det);
                this.columnid_groupe_user = new global::System.Data.DataColumn("id_groupe_user", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_groupe_user);
                this.columnid_user = new global::System.Data.DataColumn("id_user", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user);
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

            public int id_groupe_user_det {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_groupe_user_det.id_groupe_user_detColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_groupe_user_det\' in table \'crmp_groupe_user_det\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_groupe_user_det.id_groupe_user_detColumn] = value;
                }
            }

            public int id_groupe_user {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_groupe_user_det.id_groupe_userColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_groupe_user\' in table \'crmp_groupe_user_det\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_groupe_user_det.id_groupe_userColumn] = value;
                }
            }

            public short id_user {
                get {
                    try {
                        return ((short)(this[this.tablecrmp_groupe_user_det.id_userColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user\' in table \'crmp_groupe_user_det\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_groupe_user_det.id_userColumn] = value;
                }
            }
            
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
        
    }
}
#pragma warning restore 1591
