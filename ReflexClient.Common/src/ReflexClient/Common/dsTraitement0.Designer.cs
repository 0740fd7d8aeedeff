#pragma warning disable 1591
// Generated from the parts' uses of dsTraitement0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsTraitement0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsTraitement0 : global::System.Data.DataSet {
        
        private crmx_traitementDataTable tablecrmx_traitement;
        
        public dsTraitement0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmx_traitementDataTable crmx_traitement {
            get {
                return this.tablecrmx_traitement;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsTraitement0 cln = ((dsTraitement0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmx_traitement = ((crmx_traitementDataTable)(base.Tables["crmx_traitement"]));
            if ((this.tablecrmx_traitement != null)) {
                this.tablecrmx_traitement.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsTraitement0";
            this.EnforceConstraints = true;
            this.tablecrmx_traitement = new crmx_traitementDataTable();
            base.Tables.Add(this.tablecrmx_traitement);
        }
        
        public delegate void crmx_traitementRowChangeEventHandler(object sender, crmx_traitementRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmx_traitementDataTable : global::System.Data.TypedTableBase<crmx_traitementRow> {
            
            private global::System.Data.DataColumn columncode_traitement;
            
            private global::System.Data.DataColumn columnid_session;
            
            private global::System.Data.DataColumn columnrequete_sql;
            
            public crmx_traitementDataTable() {
                this.TableName = "crmx_traitement";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn code_traitementColumn {
                get {
                    return this.columncode_traitement;
                }
            }
            
            public global::System.Data.DataColumn id_sessionColumn {
                get {
                    return this.columnid_session;
                }
            }
            
            public global::System.Data.DataColumn requete_sqlColumn {
                get {
                    return this.columnrequete_sql;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmx_traitementRow this[int index] {
                get {
                    return ((crmx_traitementRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmx_traitementRow(crmx_traitementRow row) {
                this.Rows.Add(row);
            }
            
            public crmx_traitementRow Newcrmx_traitementRow() {
                return ((crmx_traitementRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmx_traitementDataTable cln = ((crmx_traitementDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmx_traitementDataTable();
            }
            
            internal void InitVars() {
                this.columncode_traitement = base.Columns["code_traitement"];
                this.columnid_session = base.Columns["id_session"];
                this.columnrequete_sql = base.Columns["requete_sql"];
            }
            
            private void InitClass() {
                this.columncode_traitement = new global::System.Data.DataColumn("code_traitement", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncode_traitement);
                this.columnid_session = new global::System.Data.DataColumn("id_session", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_session);
                this.columnrequete_sql = new global::System.Data.DataColumn("requete_sql", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnrequete_sql);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmx_traitementRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmx_traitementRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmx_traitementRow : global::System.Data.DataRow {
            
            private crmx_traitementDataTable tablecrmx_traitement;
            
            internal crmx_traitementRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmx_traitement = ((crmx_traitementDataTable)(this.Table));
            }
            
            public string code_traitement {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_traitement.code_traitementColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'code_traitement\' in table \'crmx_traitement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_traitement.code_traitementColumn] = value;
                }
            }
            
            public int id_session {
                get {
                    try {
                        return ((int)(this[this.tablecrmx_traitement.id_sessionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_session\' in table \'crmx_traitement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_traitement.id_sessionColumn] = value;
                }
            }
            
            public string requete_sql {
                get {
                    try {
                        return ((string)(this[this.tablecrmx_traitement.requete_sqlColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'requete_sql\' in table \'crmx_traitement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmx_traitement.requete_sqlColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmx_traitementRowChangeEvent : global::System.EventArgs {
            
            private crmx_traitementRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmx_traitementRowChangeEvent(crmx_traitementRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmx_traitementRow Row {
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
