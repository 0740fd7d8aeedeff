#pragma warning disable 1591
// Generated from the parts' uses of dsSession1.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsSession1")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsSession1 : global::System.Data.DataSet {
        
        private crmx_sessionDataTable tablecrmx_session;
        
        public dsSession1() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmx_sessionDataTable crmx_session {
            get {
                return this.tablecrmx_session;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsSession1 cln = ((dsSession1)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmx_session = ((crmx_sessionDataTable)(base.Tables["crmx_session"]));
            if ((this.tablecrmx_session != null)) {
                this.tablecrmx_session.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsSession1";
            this.EnforceConstraints = true;
            this.tablecrmx_session = new crmx_sessionDataTable();
            base.Tables.Add(this.tablecrmx_session);
        }
        
        public delegate void crmx_sessionRowChangeEventHandler(object sender, crmx_sessionRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmx_sessionDataTable : global::System.Data.TypedTableBase<crmx_sessionRow> {

            private global::System.Data.DataColumn columnid_session;

            public global::System.Data.DataColumn id_sessionColumn {
                get {
                    return this.columnid_session;
                }
            }

            private global::System.Data.DataColumn columnid_base;

            public global::System.Data.DataColumn id_baseColumn {
                get {
                    return this.columnid_base;
                }
            }

            private global::System.Data.DataColumn columnnom_base;

            public global::System.Data.DataColumn nom_baseColumn {
                get {
                    return this.columnnom_base;
                }
            }

            private global::System.Data.DataColumn columnnom_machine;

            public global::System.Data.DataColumn nom_machineColumn {
                get {
                    return this.columnnom_machine;
                }
            }

            private global::System.Data.DataColumn columntype_session;

            public global::System.Data.DataColumn type_sessionColumn {
                get {
                    return this.columntype_session;
                }
            }

            private global::System.Data.DataColumn columnlib_type_session;

            public global::System.Data.DataColumn lib_type_sessionColumn {
                get {
                    return this.columnlib_type_session;
                }
            }
            
            public crmx_sessionDataTable() {
                this.TableName = "crmx_session";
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
            
            public crmx_sessionRow this[int index] {
                get {
                    return ((crmx_sessionRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmx_sessionRow(crmx_sessionRow row) {
                this.Rows.Add(row);
            }
            
            public crmx_sessionRow Newcrmx_sessionRow() {
                return ((crmx_sessionRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmx_sessionDataTable cln = ((crmx_sessionDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmx_sessionDataTable();
            }
            
            internal void InitVars() {
                this.columnid_session = base.Columns["id_session"];
                this.columnid_base = base.Columns["id_base"];
                this.columnnom_base = base.Columns["nom_base"];
                this.columnnom_machine = base.Columns["nom_machine"];
                this.columntype_session = base.Columns["type_session"];
                this.columnlib_type_session = base.Columns["lib_type_session"];
            }
            
            private void InitClass() {
                this.columnid_session = new global::System.Data.DataColumn("id_session", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_session);
                this.columnid_base = new global::System.Data.DataColumn("id_base", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_base);
                this.columnnom_base = new global::System.Data.DataColumn("nom_base", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnom_base);
                this.columnnom_machine = new global::System.Data.DataColumn("nom_machine", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnom_machine);
                this.columntype_session = new global::System.Data.DataColumn("type_session", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columntype_session);
                this.columnlib_type_session = new global::System.Data.DataColumn("lib_type_session", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_type_session);
                // The other columns of a session (as dsSession0), which the session screens show.
                base.Columns.Add("user_windows", typeof(string));
                base.Columns.Add("message", typeof(string));
                base.Columns.Add("message_erreur", typeof(string));
                base.Columns.Add("nb_erreurs", typeof(int));
                base.Columns.Add("nb_modifs_in", typeof(int));
                base.Columns.Add("nb_modifs_out", typeof(int));
                base.Columns.Add("date_debut", typeof(global::System.DateTime));
                base.Columns.Add("date_fin", typeof(global::System.DateTime));
                base.Columns.Add("duree", typeof(int));
                base.Columns.Add("session_terminee", typeof(string));
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmx_sessionRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmx_sessionRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmx_sessionRow : global::System.Data.DataRow {

            public int id_session {
                get {
                    try {
                        return ((int)(this[this.tablecrmx_session.id_sessionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_session\' in table \'crmx_session\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_session.id_sessionColumn] = value;
                }
            }

            public int id_base {
                get {
                    try {
                        return ((int)(this[this.tablecrmx_session.id_baseColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_base\' in table \'crmx_session\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_session.id_baseColumn] = value;
                }
            }

            public string nom_base {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_session.nom_baseColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'nom_base\' in table \'crmx_session\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_session.nom_baseColumn] = value;
                }
            }

            public string nom_machine {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_session.nom_machineColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'nom_machine\' in table \'crmx_session\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_session.nom_machineColumn] = value;
                }
            }

            public string type_session {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_session.type_sessionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'type_session\' in table \'crmx_session\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_session.type_sessionColumn] = value;
                }
            }

            public string lib_type_session {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_session.lib_type_sessionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_type_session\' in table \'crmx_session\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_session.lib_type_sessionColumn] = value;
                }
            }
            
            private crmx_sessionDataTable tablecrmx_session;
            
            internal crmx_sessionRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmx_session = ((crmx_sessionDataTable)(this.Table));
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmx_sessionRowChangeEvent : global::System.EventArgs {
            
            private crmx_sessionRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmx_sessionRowChangeEvent(crmx_sessionRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmx_sessionRow Row {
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
