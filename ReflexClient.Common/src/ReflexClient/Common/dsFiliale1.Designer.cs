#pragma warning disable 1591
// Generated from the parts' uses of dsFiliale1.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsFiliale1")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsFiliale1 : global::System.Data.DataSet {
        
        private crmd_filialeDataTable tablecrmd_filiale;
        
        public dsFiliale1() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_filialeDataTable crmd_filiale {
            get {
                return this.tablecrmd_filiale;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsFiliale1 cln = ((dsFiliale1)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmd_filiale = ((crmd_filialeDataTable)(base.Tables["crmd_filiale"]));
            if ((this.tablecrmd_filiale != null)) {
                this.tablecrmd_filiale.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsFiliale1";
            this.EnforceConstraints = true;
            this.tablecrmd_filiale = new crmd_filialeDataTable();
            base.Tables.Add(this.tablecrmd_filiale);
        }
        
        public delegate void crmd_filialeRowChangeEventHandler(object sender, crmd_filialeRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_filialeDataTable : global::System.Data.TypedTableBase<crmd_filialeRow> {
            
            private global::System.Data.DataColumn columnid_filiale;
            
            private global::System.Data.DataColumn columnid_groupe;
            
            private global::System.Data.DataColumn columnid_relation;
            
            private global::System.Data.DataColumn columnid_societe_filiale;
            
            private global::System.Data.DataColumn columnid_societe_mere;
            
            private global::System.Data.DataColumn columnid_type_relation;
            
            private global::System.Data.DataColumn columnlib_groupe;
            
            private global::System.Data.DataColumn columnlib_societe;
            
            private global::System.Data.DataColumn columnlib_type_relation;
            
            private global::System.Data.DataColumn columnnb_societe_filiale;
            
            private global::System.Data.DataColumn columnnb_societe_mere;
            
            private global::System.Data.DataColumn columnpourcentage;
            
            public crmd_filialeDataTable() {
                this.TableName = "crmd_filiale";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_filialeColumn {
                get {
                    return this.columnid_filiale;
                }
            }
            
            public global::System.Data.DataColumn id_groupeColumn {
                get {
                    return this.columnid_groupe;
                }
            }
            
            public global::System.Data.DataColumn id_relationColumn {
                get {
                    return this.columnid_relation;
                }
            }
            
            public global::System.Data.DataColumn id_societe_filialeColumn {
                get {
                    return this.columnid_societe_filiale;
                }
            }
            
            public global::System.Data.DataColumn id_societe_mereColumn {
                get {
                    return this.columnid_societe_mere;
                }
            }
            
            public global::System.Data.DataColumn id_type_relationColumn {
                get {
                    return this.columnid_type_relation;
                }
            }
            
            public global::System.Data.DataColumn lib_groupeColumn {
                get {
                    return this.columnlib_groupe;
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
            
            public global::System.Data.DataColumn nb_societe_filialeColumn {
                get {
                    return this.columnnb_societe_filiale;
                }
            }
            
            public global::System.Data.DataColumn nb_societe_mereColumn {
                get {
                    return this.columnnb_societe_mere;
                }
            }
            
            public global::System.Data.DataColumn pourcentageColumn {
                get {
                    return this.columnpourcentage;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmd_filialeRow this[int index] {
                get {
                    return ((crmd_filialeRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_filialeRow(crmd_filialeRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_filialeRow Newcrmd_filialeRow() {
                return ((crmd_filialeRow)(this.NewRow()));
            }
            
            public crmd_filialeRow FindByid_filiale(int id_filiale) {
                return ((crmd_filialeRow)(this.Rows.Find(new object[] {
                            id_filiale})));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_filialeDataTable cln = ((crmd_filialeDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_filialeDataTable();
            }
            
            internal void InitVars() {
                this.columnid_filiale = base.Columns["id_filiale"];
                this.columnid_groupe = base.Columns["id_groupe"];
                this.columnid_relation = base.Columns["id_relation"];
                this.columnid_societe_filiale = base.Columns["id_societe_filiale"];
                this.columnid_societe_mere = base.Columns["id_societe_mere"];
                this.columnid_type_relation = base.Columns["id_type_relation"];
                this.columnlib_groupe = base.Columns["lib_groupe"];
                this.columnlib_societe = base.Columns["lib_societe"];
                this.columnlib_type_relation = base.Columns["lib_type_relation"];
                this.columnnb_societe_filiale = base.Columns["nb_societe_filiale"];
                this.columnnb_societe_mere = base.Columns["nb_societe_mere"];
                this.columnpourcentage = base.Columns["pourcentage"];
            }
            
            private void InitClass() {
                this.columnid_filiale = new global::System.Data.DataColumn("id_filiale", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_filiale);
                this.columnid_groupe = new global::System.Data.DataColumn("id_groupe", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_groupe);
                this.columnid_relation = new global::System.Data.DataColumn("id_relation", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_relation);
                this.columnid_societe_filiale = new global::System.Data.DataColumn("id_societe_filiale", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_societe_filiale);
                this.columnid_societe_mere = new global::System.Data.DataColumn("id_societe_mere", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_societe_mere);
                this.columnid_type_relation = new global::System.Data.DataColumn("id_type_relation", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_type_relation);
                this.columnlib_groupe = new global::System.Data.DataColumn("lib_groupe", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_groupe);
                this.columnlib_societe = new global::System.Data.DataColumn("lib_societe", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_societe);
                this.columnlib_type_relation = new global::System.Data.DataColumn("lib_type_relation", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_type_relation);
                this.columnnb_societe_filiale = new global::System.Data.DataColumn("nb_societe_filiale", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnb_societe_filiale);
                this.columnnb_societe_mere = new global::System.Data.DataColumn("nb_societe_mere", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnb_societe_mere);
                this.columnpourcentage = new global::System.Data.DataColumn("pourcentage", typeof(decimal), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnpourcentage);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnid_filiale}, true));
                this.columnid_filiale.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_filialeRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmd_filialeRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_filialeRow : global::System.Data.DataRow {
            
            private crmd_filialeDataTable tablecrmd_filiale;
            
            internal crmd_filialeRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_filiale = ((crmd_filialeDataTable)(this.Table));
            }
            
            public int id_filiale {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_filiale.id_filialeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_filiale\' in table \'crmd_filiale\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_filiale.id_filialeColumn] = value;
                }
            }
            
            public int id_groupe {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_filiale.id_groupeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_groupe\' in table \'crmd_filiale\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_filiale.id_groupeColumn] = value;
                }
            }
            
            public int id_relation {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_filiale.id_relationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_relation\' in table \'crmd_filiale\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_filiale.id_relationColumn] = value;
                }
            }
            
            public int id_societe_filiale {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_filiale.id_societe_filialeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_societe_filiale\' in table \'crmd_filiale\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_filiale.id_societe_filialeColumn] = value;
                }
            }
            
            public int id_societe_mere {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_filiale.id_societe_mereColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_societe_mere\' in table \'crmd_filiale\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_filiale.id_societe_mereColumn] = value;
                }
            }
            
            public byte id_type_relation {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_filiale.id_type_relationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_type_relation\' in table \'crmd_filiale\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_filiale.id_type_relationColumn] = value;
                }
            }
            
            public string lib_groupe {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_filiale.lib_groupeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_groupe\' in table \'crmd_filiale\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_filiale.lib_groupeColumn] = value;
                }
            }
            
            public string lib_societe {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_filiale.lib_societeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_societe\' in table \'crmd_filiale\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_filiale.lib_societeColumn] = value;
                }
            }
            
            public string lib_type_relation {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_filiale.lib_type_relationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_type_relation\' in table \'crmd_filiale\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_filiale.lib_type_relationColumn] = value;
                }
            }
            
            public int nb_societe_filiale {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_filiale.nb_societe_filialeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'nb_societe_filiale\' in table \'crmd_filiale\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_filiale.nb_societe_filialeColumn] = value;
                }
            }
            
            public int nb_societe_mere {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_filiale.nb_societe_mereColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'nb_societe_mere\' in table \'crmd_filiale\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_filiale.nb_societe_mereColumn] = value;
                }
            }
            
            public decimal pourcentage {
                get {
                    try {
                        return ((decimal)(this[this.tablecrmd_filiale.pourcentageColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'pourcentage\' in table \'crmd_filiale\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_filiale.pourcentageColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_filialeRowChangeEvent : global::System.EventArgs {
            
            private crmd_filialeRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_filialeRowChangeEvent(crmd_filialeRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_filialeRow Row {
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
