#pragma warning disable 1591
// Generated from the parts' uses of dsAgendaEvt3.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsAgendaEvt3")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsAgendaEvt3 : global::System.Data.DataSet {
        
        private dtEvenementDataTable tabledtEvenement;
        
        private dtGroupeDataTable tabledtGroupe;
        
        public dsAgendaEvt3() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public dtEvenementDataTable dtEvenement {
            get {
                return this.tabledtEvenement;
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
            dsAgendaEvt3 cln = ((dsAgendaEvt3)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tabledtEvenement = ((dtEvenementDataTable)(base.Tables["dtEvenement"]));
            if ((this.tabledtEvenement != null)) {
                this.tabledtEvenement.InitVars();
            }
            this.tabledtGroupe = ((dtGroupeDataTable)(base.Tables["dtGroupe"]));
            if ((this.tabledtGroupe != null)) {
                this.tabledtGroupe.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsAgendaEvt3";
            this.EnforceConstraints = true;
            this.tabledtEvenement = new dtEvenementDataTable();
            base.Tables.Add(this.tabledtEvenement);
            this.tabledtGroupe = new dtGroupeDataTable();
            base.Tables.Add(this.tabledtGroupe);
        }
        
        public delegate void dtEvenementRowChangeEventHandler(object sender, dtEvenementRowChangeEvent e);
        
        public delegate void dtGroupeRowChangeEventHandler(object sender, dtGroupeRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class dtEvenementDataTable : global::System.Data.TypedTableBase<dtEvenementRow> {
            
            private global::System.Data.DataColumn columnid_enreg;
            
            private global::System.Data.DataColumn columnid_event;
            
            private global::System.Data.DataColumn columnid_table;
            
            private global::System.Data.DataColumn columnid_statut_tache;
            
            private global::System.Data.DataColumn columnnouveau;
            
            public dtEvenementDataTable() {
                this.TableName = "dtEvenement";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_enregColumn {
                get {
                    return this.columnid_enreg;
                }
            }
            
            public global::System.Data.DataColumn id_eventColumn {
                get {
                    return this.columnid_event;
                }
            }
            
            public global::System.Data.DataColumn id_tableColumn {
                get {
                    return this.columnid_table;
                }
            }
            
            public global::System.Data.DataColumn id_statut_tacheColumn {
                get {
                    return this.columnid_statut_tache;
                }
            }
            
            public global::System.Data.DataColumn nouveauColumn {
                get {
                    return this.columnnouveau;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public dtEvenementRow this[int index] {
                get {
                    return ((dtEvenementRow)(this.Rows[index]));
                }
            }
            
            public void AdddtEvenementRow(dtEvenementRow row) {
                this.Rows.Add(row);
            }
            
            public dtEvenementRow NewdtEvenementRow() {
                return ((dtEvenementRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                dtEvenementDataTable cln = ((dtEvenementDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new dtEvenementDataTable();
            }
            
            internal void InitVars() {
                this.columnid_enreg = base.Columns["id_enreg"];
                this.columnid_event = base.Columns["id_event"];
                this.columnid_table = base.Columns["id_table"];
                this.columnid_statut_tache = base.Columns["id_statut_tache"];
                this.columnnouveau = base.Columns["nouveau"];
            }
            
            private void InitClass() {
                this.columnid_enreg = new global::System.Data.DataColumn("id_enreg", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_enreg);
                this.columnid_event = new global::System.Data.DataColumn("id_event", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_event);
                this.columnid_table = new global::System.Data.DataColumn("id_table", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_table);
                this.columnid_statut_tache = new global::System.Data.DataColumn("id_statut_tache", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_statut_tache);
                this.columnnouveau = new global::System.Data.DataColumn("nouveau", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnouveau);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new dtEvenementRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(dtEvenementRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class dtEvenementRow : global::System.Data.DataRow {
            
            private dtEvenementDataTable tabledtEvenement;
            
            internal dtEvenementRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledtEvenement = ((dtEvenementDataTable)(this.Table));
            }
            
            public int id_enreg {
                get {
                    try {
                        return ((int)(this[this.tabledtEvenement.id_enregColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_enreg\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.id_enregColumn] = value;
                }
            }
            
            public int id_event {
                get {
                    try {
                        return ((int)(this[this.tabledtEvenement.id_eventColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_event\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.id_eventColumn] = value;
                }
            }
            
            public short id_table {
                get {
                    try {
                        return ((short)(this[this.tabledtEvenement.id_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_table\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.id_tableColumn] = value;
                }
            }
            
            public byte id_statut_tache {
                get {
                    try {
                        return ((byte)(this[this.tabledtEvenement.id_statut_tacheColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_statut_tache\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.id_statut_tacheColumn] = value;
                }
            }
            
            public bool nouveau {
                get {
                    try {
                        return ((bool)(this[this.tabledtEvenement.nouveauColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'nouveau\' in table \'dtEvenement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtEvenement.nouveauColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class dtEvenementRowChangeEvent : global::System.EventArgs {
            
            private dtEvenementRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public dtEvenementRowChangeEvent(dtEvenementRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public dtEvenementRow Row {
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
            
            public dtGroupeDataTable() {
                this.TableName = "dtGroupe";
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
            }
            
            private void InitClass() {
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
