#pragma warning disable 1591
// Generated from the parts' uses of dsSociete.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsSociete")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsSociete : global::System.Data.DataSet {
        
        private dtSocieteDataTable tabledtSociete;
        
        public dsSociete() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public dtSocieteDataTable dtSociete {
            get {
                return this.tabledtSociete;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsSociete cln = ((dsSociete)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tabledtSociete = ((dtSocieteDataTable)(base.Tables["dtSociete"]));
            if ((this.tabledtSociete != null)) {
                this.tabledtSociete.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsSociete";
            this.EnforceConstraints = true;
            this.tabledtSociete = new dtSocieteDataTable();
            base.Tables.Add(this.tabledtSociete);
        }
        
        public delegate void dtSocieteRowChangeEventHandler(object sender, dtSocieteRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class dtSocieteDataTable : global::System.Data.TypedTableBase<dtSocieteRow> {
            
            private global::System.Data.DataColumn columncode_departem_fr;
            
            private global::System.Data.DataColumn columncode_postal;
            
            private global::System.Data.DataColumn columnid_societe;
            
            private global::System.Data.DataColumn columnlib_societe;
            
            private global::System.Data.DataColumn columnville;
            
            public dtSocieteDataTable() {
                this.TableName = "dtSociete";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn code_departem_frColumn {
                get {
                    return this.columncode_departem_fr;
                }
            }
            
            public global::System.Data.DataColumn code_postalColumn {
                get {
                    return this.columncode_postal;
                }
            }
            
            public global::System.Data.DataColumn id_societeColumn {
                get {
                    return this.columnid_societe;
                }
            }
            
            public global::System.Data.DataColumn lib_societeColumn {
                get {
                    return this.columnlib_societe;
                }
            }
            
            public global::System.Data.DataColumn villeColumn {
                get {
                    return this.columnville;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public dtSocieteRow this[int index] {
                get {
                    return ((dtSocieteRow)(this.Rows[index]));
                }
            }
            
            public void AdddtSocieteRow(dtSocieteRow row) {
                this.Rows.Add(row);
            }
            
            public dtSocieteRow NewdtSocieteRow() {
                return ((dtSocieteRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                dtSocieteDataTable cln = ((dtSocieteDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new dtSocieteDataTable();
            }
            
            internal void InitVars() {
                this.columncode_departem_fr = base.Columns["code_departem_fr"];
                this.columncode_postal = base.Columns["code_postal"];
                this.columnid_societe = base.Columns["id_societe"];
                this.columnlib_societe = base.Columns["lib_societe"];
                this.columnville = base.Columns["ville"];
            }
            
            private void InitClass() {
                this.columncode_departem_fr = new global::System.Data.DataColumn("code_departem_fr", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncode_departem_fr);
                this.columncode_postal = new global::System.Data.DataColumn("code_postal", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncode_postal);
                this.columnid_societe = new global::System.Data.DataColumn("id_societe", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_societe);
                this.columnlib_societe = new global::System.Data.DataColumn("lib_societe", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_societe);
                this.columnville = new global::System.Data.DataColumn("ville", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnville);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new dtSocieteRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(dtSocieteRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class dtSocieteRow : global::System.Data.DataRow {
            
            private dtSocieteDataTable tabledtSociete;
            
            internal dtSocieteRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledtSociete = ((dtSocieteDataTable)(this.Table));
            }
            
            public string code_departem_fr {
                get {
                    try {
                        return ((string)(this[this.tabledtSociete.code_departem_frColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'code_departem_fr\' in table \'dtSociete\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtSociete.code_departem_frColumn] = value;
                }
            }
            
            public string code_postal {
                get {
                    try {
                        return ((string)(this[this.tabledtSociete.code_postalColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'code_postal\' in table \'dtSociete\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtSociete.code_postalColumn] = value;
                }
            }
            
            public int id_societe {
                get {
                    try {
                        return ((int)(this[this.tabledtSociete.id_societeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_societe\' in table \'dtSociete\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtSociete.id_societeColumn] = value;
                }
            }
            
            public string lib_societe {
                get {
                    try {
                        return ((string)(this[this.tabledtSociete.lib_societeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_societe\' in table \'dtSociete\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtSociete.lib_societeColumn] = value;
                }
            }
            
            public string ville {
                get {
                    try {
                        return ((string)(this[this.tabledtSociete.villeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ville\' in table \'dtSociete\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtSociete.villeColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class dtSocieteRowChangeEvent : global::System.EventArgs {
            
            private dtSocieteRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public dtSocieteRowChangeEvent(dtSocieteRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public dtSocieteRow Row {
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
