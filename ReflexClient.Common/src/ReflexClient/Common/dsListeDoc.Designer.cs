#pragma warning disable 1591
// Generated from the parts' uses of dsListeDoc.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsListeDoc")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsListeDoc : global::System.Data.DataSet {
        
        private crmd_xmldoc_partDataTable tablecrmd_xmldoc_part;
        
        private dtDocDataTable tabledtDoc;
        
        private dtGroupeDataTable tabledtGroupe;
        
        public dsListeDoc() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_xmldoc_partDataTable crmd_xmldoc_part {
            get {
                return this.tablecrmd_xmldoc_part;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public dtDocDataTable dtDoc {
            get {
                return this.tabledtDoc;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public dtGroupeDataTable dtGroupe {
            get {
                return this.tabledtGroupe;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsListeDoc cln = ((dsListeDoc)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmd_xmldoc_part = ((crmd_xmldoc_partDataTable)(base.Tables["crmd_xmldoc_part"]));
            if ((this.tablecrmd_xmldoc_part != null)) {
                this.tablecrmd_xmldoc_part.InitVars();
            }
            this.tabledtDoc = ((dtDocDataTable)(base.Tables["dtDoc"]));
            if ((this.tabledtDoc != null)) {
                this.tabledtDoc.InitVars();
            }
            this.tabledtGroupe = ((dtGroupeDataTable)(base.Tables["dtGroupe"]));
            if ((this.tabledtGroupe != null)) {
                this.tabledtGroupe.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsListeDoc";
            this.EnforceConstraints = true;
            this.tablecrmd_xmldoc_part = new crmd_xmldoc_partDataTable();
            base.Tables.Add(this.tablecrmd_xmldoc_part);
            this.tabledtDoc = new dtDocDataTable();
            base.Tables.Add(this.tabledtDoc);
            this.tabledtGroupe = new dtGroupeDataTable();
            base.Tables.Add(this.tabledtGroupe);
        }
        
        public delegate void crmd_xmldoc_partRowChangeEventHandler(object sender, crmd_xmldoc_partRowChangeEvent e);
        
        public delegate void dtDocRowChangeEventHandler(object sender, dtDocRowChangeEvent e);
        
        public delegate void dtGroupeRowChangeEventHandler(object sender, dtGroupeRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_xmldoc_partDataTable : global::System.Data.TypedTableBase<crmd_xmldoc_partRow> {
            
            public crmd_xmldoc_partDataTable() {
                this.TableName = "crmd_xmldoc_part";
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
            
            public crmd_xmldoc_partRow this[int index] {
                get {
                    return ((crmd_xmldoc_partRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_xmldoc_partRow(crmd_xmldoc_partRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_xmldoc_partRow Newcrmd_xmldoc_partRow() {
                return ((crmd_xmldoc_partRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_xmldoc_partDataTable cln = ((crmd_xmldoc_partDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_xmldoc_partDataTable();
            }
            
            internal void InitVars() {
            }
            
            private void InitClass() {
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_xmldoc_partRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmd_xmldoc_partRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_xmldoc_partRow : global::System.Data.DataRow {
            
            private crmd_xmldoc_partDataTable tablecrmd_xmldoc_part;
            
            internal crmd_xmldoc_partRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_xmldoc_part = ((crmd_xmldoc_partDataTable)(this.Table));
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_xmldoc_partRowChangeEvent : global::System.EventArgs {
            
            private crmd_xmldoc_partRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_xmldoc_partRowChangeEvent(crmd_xmldoc_partRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_xmldoc_partRow Row {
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
        public partial class dtDocDataTable : global::System.Data.TypedTableBase<dtDocRow> {
            
            private global::System.Data.DataColumn columnid_doc;
            
            private global::System.Data.DataColumn columnlibelle_doc;
            
            private global::System.Data.DataColumn columnnom_prenom_user;
            
            private global::System.Data.DataColumn columnid_groupe_liste;
            
            public dtDocDataTable() {
                this.TableName = "dtDoc";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_docColumn {
                get {
                    return this.columnid_doc;
                }
            }
            
            public global::System.Data.DataColumn libelle_docColumn {
                get {
                    return this.columnlibelle_doc;
                }
            }
            
            public global::System.Data.DataColumn nom_prenom_userColumn {
                get {
                    return this.columnnom_prenom_user;
                }
            }
            
            public global::System.Data.DataColumn id_groupe_listeColumn {
                get {
                    return this.columnid_groupe_liste;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public dtDocRow this[int index] {
                get {
                    return ((dtDocRow)(this.Rows[index]));
                }
            }
            
            public void AdddtDocRow(dtDocRow row) {
                this.Rows.Add(row);
            }
            
            public dtDocRow NewdtDocRow() {
                return ((dtDocRow)(this.NewRow()));
            }
            
            public void RemovedtDocRow(dtDocRow row) {
                this.Rows.Remove(row);
            }
            
            public override global::System.Data.DataTable Clone() {
                dtDocDataTable cln = ((dtDocDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new dtDocDataTable();
            }
            
            internal void InitVars() {
                this.columnid_doc = base.Columns["id_doc"];
                this.columnlibelle_doc = base.Columns["libelle_doc"];
                this.columnnom_prenom_user = base.Columns["nom_prenom_user"];
                this.columnid_groupe_liste = base.Columns["id_groupe_liste"];
            }
            
            private void InitClass() {
                this.columnid_doc = new global::System.Data.DataColumn("id_doc", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_doc);
                this.columnlibelle_doc = new global::System.Data.DataColumn("libelle_doc", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlibelle_doc);
                this.columnnom_prenom_user = new global::System.Data.DataColumn("nom_prenom_user", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnom_prenom_user);
                this.columnid_groupe_liste = new global::System.Data.DataColumn("id_groupe_liste", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_groupe_liste);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnid_doc}, true));
                this.columnid_doc.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new dtDocRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(dtDocRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class dtDocRow : global::System.Data.DataRow {
            
            private dtDocDataTable tabledtDoc;
            
            internal dtDocRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledtDoc = ((dtDocDataTable)(this.Table));
            }
            
            public int id_doc {
                get {
                    try {
                        return ((int)(this[this.tabledtDoc.id_docColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_doc\' in table \'dtDoc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtDoc.id_docColumn] = value;
                }
            }
            
            public string libelle_doc {
                get {
                    try {
                        return ((string)(this[this.tabledtDoc.libelle_docColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'libelle_doc\' in table \'dtDoc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtDoc.libelle_docColumn] = value;
                }
            }
            
            public string nom_prenom_user {
                get {
                    try {
                        return ((string)(this[this.tabledtDoc.nom_prenom_userColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'nom_prenom_user\' in table \'dtDoc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtDoc.nom_prenom_userColumn] = value;
                }
            }
            
            public int id_groupe_liste {
                get {
                    try {
                        return ((int)(this[this.tabledtDoc.id_groupe_listeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_groupe_liste\' in table \'dtDoc\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtDoc.id_groupe_listeColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class dtDocRowChangeEvent : global::System.EventArgs {
            
            private dtDocRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public dtDocRowChangeEvent(dtDocRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public dtDocRow Row {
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
            
            private global::System.Data.DataColumn columnid_groupe_liste;
            
            private global::System.Data.DataColumn columnlib_groupe_liste;
            
            public dtGroupeDataTable() {
                this.TableName = "dtGroupe";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_groupe_listeColumn {
                get {
                    return this.columnid_groupe_liste;
                }
            }
            
            public global::System.Data.DataColumn lib_groupe_listeColumn {
                get {
                    return this.columnlib_groupe_liste;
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
                this.columnid_groupe_liste = base.Columns["id_groupe_liste"];
                this.columnlib_groupe_liste = base.Columns["lib_groupe_liste"];
            }
            
            private void InitClass() {
                this.columnid_groupe_liste = new global::System.Data.DataColumn("id_groupe_liste", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_groupe_liste);
                this.columnlib_groupe_liste = new global::System.Data.DataColumn("lib_groupe_liste", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_groupe_liste);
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
            
            public int id_groupe_liste {
                get {
                    try {
                        return ((int)(this[this.tabledtGroupe.id_groupe_listeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_groupe_liste\' in table \'dtGroupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtGroupe.id_groupe_listeColumn] = value;
                }
            }
            
            public string lib_groupe_liste {
                get {
                    try {
                        return ((string)(this[this.tabledtGroupe.lib_groupe_listeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_groupe_liste\' in table \'dtGroupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtGroupe.lib_groupe_listeColumn] = value;
                }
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
        
    }
}
#pragma warning restore 1591
