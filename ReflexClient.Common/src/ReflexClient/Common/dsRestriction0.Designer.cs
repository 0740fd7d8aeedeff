#pragma warning disable 1591
// Generated from the parts' uses of dsRestriction0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsRestriction0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsRestriction0 : global::System.Data.DataSet {
        
        private crmp_restrictionDataTable tablecrmp_restriction;
        
        public dsRestriction0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_restrictionDataTable crmp_restriction {
            get {
                return this.tablecrmp_restriction;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsRestriction0 cln = ((dsRestriction0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmp_restriction = ((crmp_restrictionDataTable)(base.Tables["crmp_restriction"]));
            if ((this.tablecrmp_restriction != null)) {
                this.tablecrmp_restriction.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsRestriction0";
            this.EnforceConstraints = true;
            this.tablecrmp_restriction = new crmp_restrictionDataTable();
            base.Tables.Add(this.tablecrmp_restriction);
        }
        
        public delegate void crmp_restrictionRowChangeEventHandler(object sender, crmp_restrictionRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmp_restrictionDataTable : global::System.Data.TypedTableBase<crmp_restrictionRow> {

            private global::System.Data.DataColumn columnid_env;

            public global::System.Data.DataColumn id_envColumn {
                get {
                    return this.columnid_env;
                }
            }

            private global::System.Data.DataColumn columnid_enreg_structure;

            public global::System.Data.DataColumn id_enreg_structureColumn {
                get {
                    return this.columnid_enreg_structure;
                }
            }
            
            private global::System.Data.DataColumn columnactif;
            
            private global::System.Data.DataColumn columnid_restriction;
            
            private global::System.Data.DataColumn columnlib_restriction;
            
            private global::System.Data.DataColumn columnrequete_sql;
            
            private global::System.Data.DataColumn columnserial;
            
            public crmp_restrictionDataTable() {
                this.TableName = "crmp_restriction";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn actifColumn {
                get {
                    return this.columnactif;
                }
            }
            
            public global::System.Data.DataColumn id_restrictionColumn {
                get {
                    return this.columnid_restriction;
                }
            }
            
            public global::System.Data.DataColumn lib_restrictionColumn {
                get {
                    return this.columnlib_restriction;
                }
            }
            
            public global::System.Data.DataColumn requete_sqlColumn {
                get {
                    return this.columnrequete_sql;
                }
            }
            
            public global::System.Data.DataColumn serialColumn {
                get {
                    return this.columnserial;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmp_restrictionRow this[int index] {
                get {
                    return ((crmp_restrictionRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_restrictionRow(crmp_restrictionRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_restrictionRow Newcrmp_restrictionRow() {
                return ((crmp_restrictionRow)(this.NewRow()));
            }
            
            public crmp_restrictionRow FindByid_restriction(int id_restriction) {
                return ((crmp_restrictionRow)(this.Rows.Find(new object[] {
                            id_restriction})));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_restrictionDataTable cln = ((crmp_restrictionDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_restrictionDataTable();
            }
            
            internal void InitVars() {
                this.columnactif = base.Columns["actif"];
                this.columnid_restriction = base.Columns["id_restriction"];
                this.columnlib_restriction = base.Columns["lib_restriction"];
                this.columnrequete_sql = base.Columns["requete_sql"];
                this.columnserial = base.Columns["serial"];
                this.columnid_env = base.Columns["id_env"];
                this.columnid_enreg_structure = base.Columns["id_enreg_structure"];
            }
            
            private void InitClass() {
                this.columnactif = new global::System.Data.DataColumn("actif", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnactif);
                this.columnid_restriction = new global::System.Data.DataColumn("id_restriction", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_restriction);
                this.columnlib_restriction = new global::System.Data.DataColumn("lib_restriction", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_restriction);
                this.columnrequete_sql = new global::System.Data.DataColumn("requete_sql", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnrequete_sql);
                this.columnserial = new global::System.Data.DataColumn("serial", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnserial);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnid_restriction}, true));
                this.columnid_restriction.AllowDBNull = false;
                this.columnid_env = new global::System.Data.DataColumn("id_env", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
                this.columnid_enreg_structure = new global::System.Data.DataColumn("id_enreg_structure", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_enreg_structure);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmp_restrictionRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_restrictionRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmp_restrictionRow : global::System.Data.DataRow {

            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmp_restriction.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmp_restriction\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_restriction.id_envColumn] = value;
                }
            }

            public int id_enreg_structure {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_restriction.id_enreg_structureColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_enreg_structure\' in table \'crmp_restriction\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_restriction.id_enreg_structureColumn] = value;
                }
            }
            
            private crmp_restrictionDataTable tablecrmp_restriction;
            
            internal crmp_restrictionRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_restriction = ((crmp_restrictionDataTable)(this.Table));
            }
            
            public bool actif {
                get {
                    try {
                        return ((bool)(this[this.tablecrmp_restriction.actifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'actif\' in table \'crmp_restriction\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_restriction.actifColumn] = value;
                }
            }
            
            public int id_restriction {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_restriction.id_restrictionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_restriction\' in table \'crmp_restriction\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_restriction.id_restrictionColumn] = value;
                }
            }
            
            public string lib_restriction {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_restriction.lib_restrictionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_restriction\' in table \'crmp_restriction\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_restriction.lib_restrictionColumn] = value;
                }
            }
            
            public string requete_sql {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_restriction.requete_sqlColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'requete_sql\' in table \'crmp_restriction\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_restriction.requete_sqlColumn] = value;
                }
            }
            
            public string serial {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_restriction.serialColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'serial\' in table \'crmp_restriction\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_restriction.serialColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmp_restrictionRowChangeEvent : global::System.EventArgs {
            
            private crmp_restrictionRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmp_restrictionRowChangeEvent(crmp_restrictionRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmp_restrictionRow Row {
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
