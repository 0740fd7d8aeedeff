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
        
        private dtGroupeDataTable tabledtGroupe;
        
        private dtPaysDataTable tabledtPays;
        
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
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public dtGroupeDataTable dtGroupe {
            get {
                return this.tabledtGroupe;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public dtPaysDataTable dtPays {
            get {
                return this.tabledtPays;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsSociete cln = ((dsSociete)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tabledtSociete = ((dtSocieteDataTable)(base.Tables["crmd_societe"]));
            if ((this.tabledtSociete != null)) {
                this.tabledtSociete.InitVars();
            }
            this.tabledtGroupe = ((dtGroupeDataTable)(base.Tables["dtGroupe"]));
            if ((this.tabledtGroupe != null)) {
                this.tabledtGroupe.InitVars();
            }
            this.tabledtPays = ((dtPaysDataTable)(base.Tables["dtPays"]));
            if ((this.tabledtPays != null)) {
                this.tabledtPays.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsSociete";
            this.EnforceConstraints = true;
            this.tabledtSociete = new dtSocieteDataTable();
            base.Tables.Add(this.tabledtSociete);
            this.tabledtGroupe = new dtGroupeDataTable();
            base.Tables.Add(this.tabledtGroupe);
            this.tabledtPays = new dtPaysDataTable();
            base.Tables.Add(this.tabledtPays);
            this.Relations.Add(new global::System.Data.DataRelation("dtGroupe_dtSociete", new global::System.Data.DataColumn[] {
                        this.tabledtGroupe.id_groupeColumn}, new global::System.Data.DataColumn[] {
                        this.tabledtSociete.id_groupeColumn}, false));
            this.Relations.Add(new global::System.Data.DataRelation("dtPays_dtSociete", new global::System.Data.DataColumn[] {
                        this.tabledtPays.cod_paysColumn}, new global::System.Data.DataColumn[] {
                        this.tabledtSociete.cod_paysColumn}, false));
        }
        
        public delegate void dtSocieteRowChangeEventHandler(object sender, dtSocieteRowChangeEvent e);
        
        public delegate void dtGroupeRowChangeEventHandler(object sender, dtGroupeRowChangeEvent e);
        
        public delegate void dtPaysRowChangeEventHandler(object sender, dtPaysRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class dtSocieteDataTable : global::System.Data.TypedTableBase<dtSocieteRow> {
            
            private global::System.Data.DataColumn columncod_pays;
            
            private global::System.Data.DataColumn columncode_departem_fr;
            
            private global::System.Data.DataColumn columncode_postal;
            
            private global::System.Data.DataColumn columnid_groupe;
            
            private global::System.Data.DataColumn columnid_societe;
            
            private global::System.Data.DataColumn columnlib_societe;
            
            private global::System.Data.DataColumn columnville;
            
            public dtSocieteDataTable() {
                this.TableName = "crmd_societe";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn cod_paysColumn {
                get {
                    return this.columncod_pays;
                }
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
            
            public global::System.Data.DataColumn id_groupeColumn {
                get {
                    return this.columnid_groupe;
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
                this.columncod_pays = base.Columns["cod_pays"];
                this.columncode_departem_fr = base.Columns["code_departem_fr"];
                this.columncode_postal = base.Columns["code_postal"];
                this.columnid_groupe = base.Columns["id_groupe"];
                this.columnid_societe = base.Columns["id_societe"];
                this.columnlib_societe = base.Columns["lib_societe"];
                this.columnville = base.Columns["ville"];
            }
            
            private void InitClass() {
                this.columncod_pays = new global::System.Data.DataColumn("cod_pays", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncod_pays);
                this.columncode_departem_fr = new global::System.Data.DataColumn("code_departem_fr", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncode_departem_fr);
                this.columncode_postal = new global::System.Data.DataColumn("code_postal", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncode_postal);
                this.columnid_groupe = new global::System.Data.DataColumn("id_groupe", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_groupe);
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
            
            public string cod_pays {
                get {
                    try {
                        return ((string)(this[this.tabledtSociete.cod_paysColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_pays\' in table \'dtSociete\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtSociete.cod_paysColumn] = value;
                }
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
            
            public int id_groupe {
                get {
                    try {
                        return ((int)(this[this.tabledtSociete.id_groupeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_groupe\' in table \'dtSociete\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtSociete.id_groupeColumn] = value;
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
            
            public dtGroupeRow dtGroupeRow {
                get {
                    return ((dtGroupeRow)(this.GetParentRow(this.Table.ParentRelations["dtGroupe_dtSociete"])));
                }
            }
            
            public dtPaysRow dtPaysRow {
                get {
                    return ((dtPaysRow)(this.GetParentRow(this.Table.ParentRelations["dtPays_dtSociete"])));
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
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class dtGroupeDataTable : global::System.Data.TypedTableBase<dtGroupeRow> {
            
            private global::System.Data.DataColumn columnid_groupe;
            
            private global::System.Data.DataColumn columnlib_groupe;
            
            public dtGroupeDataTable() {
                this.TableName = "dtGroupe";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_groupeColumn {
                get {
                    return this.columnid_groupe;
                }
            }
            
            public global::System.Data.DataColumn lib_groupeColumn {
                get {
                    return this.columnlib_groupe;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public dtGroupeRow this[int index] {
                get {
                    return ((dtGroupeRow)(this.Rows[index]));
                }
            }
            
            public void AdddtGroupeRow(dtGroupeRow row) {
                this.Rows.Add(row);
            }
            
            public dtGroupeRow NewdtGroupeRow() {
                return ((dtGroupeRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                dtGroupeDataTable cln = ((dtGroupeDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new dtGroupeDataTable();
            }
            
            internal void InitVars() {
                this.columnid_groupe = base.Columns["id_groupe"];
                this.columnlib_groupe = base.Columns["lib_groupe"];
            }
            
            private void InitClass() {
                this.columnid_groupe = new global::System.Data.DataColumn("id_groupe", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_groupe);
                this.columnlib_groupe = new global::System.Data.DataColumn("lib_groupe", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_groupe);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnid_groupe}, true));
                this.columnid_groupe.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new dtGroupeRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(dtGroupeRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class dtGroupeRow : global::System.Data.DataRow {
            
            private dtGroupeDataTable tabledtGroupe;
            
            internal dtGroupeRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledtGroupe = ((dtGroupeDataTable)(this.Table));
            }
            
            public int id_groupe {
                get {
                    try {
                        return ((int)(this[this.tabledtGroupe.id_groupeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_groupe\' in table \'dtGroupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtGroupe.id_groupeColumn] = value;
                }
            }
            
            public string lib_groupe {
                get {
                    try {
                        return ((string)(this[this.tabledtGroupe.lib_groupeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_groupe\' in table \'dtGroupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtGroupe.lib_groupeColumn] = value;
                }
            }
            
            public dtSocieteRow[] GetdtSocieteRows() {
                return ((dtSocieteRow[])(base.GetChildRows(this.Table.ChildRelations["dtGroupe_dtSociete"])));
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class dtGroupeRowChangeEvent : global::System.EventArgs {
            
            private dtGroupeRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public dtGroupeRowChangeEvent(dtGroupeRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public dtGroupeRow Row {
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
        public partial class dtPaysDataTable : global::System.Data.TypedTableBase<dtPaysRow> {
            
            private global::System.Data.DataColumn columncod_pays;
            
            private global::System.Data.DataColumn columnlib_pays;
            
            public dtPaysDataTable() {
                this.TableName = "dtPays";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn cod_paysColumn {
                get {
                    return this.columncod_pays;
                }
            }
            
            public global::System.Data.DataColumn lib_paysColumn {
                get {
                    return this.columnlib_pays;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public dtPaysRow this[int index] {
                get {
                    return ((dtPaysRow)(this.Rows[index]));
                }
            }
            
            public void AdddtPaysRow(dtPaysRow row) {
                this.Rows.Add(row);
            }
            
            public dtPaysRow NewdtPaysRow() {
                return ((dtPaysRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                dtPaysDataTable cln = ((dtPaysDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new dtPaysDataTable();
            }
            
            internal void InitVars() {
                this.columncod_pays = base.Columns["cod_pays"];
                this.columnlib_pays = base.Columns["lib_pays"];
            }
            
            private void InitClass() {
                this.columncod_pays = new global::System.Data.DataColumn("cod_pays", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncod_pays);
                this.columnlib_pays = new global::System.Data.DataColumn("lib_pays", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_pays);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columncod_pays}, true));
                this.columncod_pays.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new dtPaysRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(dtPaysRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class dtPaysRow : global::System.Data.DataRow {
            
            private dtPaysDataTable tabledtPays;
            
            internal dtPaysRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledtPays = ((dtPaysDataTable)(this.Table));
            }
            
            public string cod_pays {
                get {
                    try {
                        return ((string)(this[this.tabledtPays.cod_paysColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_pays\' in table \'dtPays\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtPays.cod_paysColumn] = value;
                }
            }
            
            public string lib_pays {
                get {
                    try {
                        return ((string)(this[this.tabledtPays.lib_paysColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_pays\' in table \'dtPays\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtPays.lib_paysColumn] = value;
                }
            }
            
            public dtSocieteRow[] GetdtSocieteRows() {
                return ((dtSocieteRow[])(base.GetChildRows(this.Table.ChildRelations["dtPays_dtSociete"])));
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class dtPaysRowChangeEvent : global::System.EventArgs {
            
            private dtPaysRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public dtPaysRowChangeEvent(dtPaysRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public dtPaysRow Row {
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
