#pragma warning disable 1591
// Generated from the parts' uses of dsFiliale0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsFiliale0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsFiliale0 : global::System.Data.DataSet {
        
        private crmd_filialeDataTable tablecrmd_filiale;
        
        public dsFiliale0() {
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
            dsFiliale0 cln = ((dsFiliale0)(base.Clone()));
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
            this.DataSetName = "dsFiliale0";
            this.EnforceConstraints = true;
            this.tablecrmd_filiale = new crmd_filialeDataTable();
            base.Tables.Add(this.tablecrmd_filiale);
        }
        
        public delegate void crmd_filialeRowChangeEventHandler(object sender, crmd_filialeRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_filialeDataTable : global::System.Data.TypedTableBase<crmd_filialeRow> {

            private global::System.Data.DataColumn columnid_env;

            public global::System.Data.DataColumn id_envColumn {
                get {
                    return this.columnid_env;
                }
            }
            
            private global::System.Data.DataColumn columnid_filiale;
            
            private global::System.Data.DataColumn columnid_relation;
            
            private global::System.Data.DataColumn columnid_societe_filiale;
            
            private global::System.Data.DataColumn columnid_societe_mere;
            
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
                this.columnid_relation = base.Columns["id_relation"];
                this.columnid_societe_filiale = base.Columns["id_societe_filiale"];
                this.columnid_societe_mere = base.Columns["id_societe_mere"];
                this.columnpourcentage = base.Columns["pourcentage"];
                this.columnid_env = base.Columns["id_env"];
            }
            
            private void InitClass() {
                this.columnid_filiale = new global::System.Data.DataColumn("id_filiale", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_filiale);
                this.columnid_relation = new global::System.Data.DataColumn("id_relation", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_relation);
                this.columnid_societe_filiale = new global::System.Data.DataColumn("id_societe_filiale", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_societe_filiale);
                this.columnid_societe_mere = new global::System.Data.DataColumn("id_societe_mere", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_societe_mere);
                this.columnpourcentage = new global::System.Data.DataColumn("pourcentage", typeof(decimal), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnpourcentage);
                this.columnid_env = new global::System.Data.DataColumn("id_env", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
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

            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_filiale.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmd_filiale\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_filiale.id_envColumn] = value;
                }
            }
            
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
