#pragma warning disable 1591
// Generated from the parts' uses of dsGroupe2.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsGroupe2")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsGroupe2 : global::System.Data.DataSet {
        
        private crmd_groupeDataTable tablecrmd_groupe;
        
        public dsGroupe2() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_groupeDataTable crmd_groupe {
            get {
                return this.tablecrmd_groupe;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsGroupe2 cln = ((dsGroupe2)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmd_groupe = ((crmd_groupeDataTable)(base.Tables["crmd_groupe"]));
            if ((this.tablecrmd_groupe != null)) {
                this.tablecrmd_groupe.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsGroupe2";
            this.EnforceConstraints = true;
            this.tablecrmd_groupe = new crmd_groupeDataTable();
            base.Tables.Add(this.tablecrmd_groupe);
        }
        
        public delegate void crmd_groupeRowChangeEventHandler(object sender, crmd_groupeRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_groupeDataTable : global::System.Data.TypedTableBase<crmd_groupeRow> {
            
            private global::System.Data.DataColumn columnid_groupe;
            
            private global::System.Data.DataColumn columnid_env;
            
            public crmd_groupeDataTable() {
                this.TableName = "crmd_groupe";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_groupeColumn {
                get {
                    return this.columnid_groupe;
                }
            }
            
            public global::System.Data.DataColumn id_envColumn {
                get {
                    return this.columnid_env;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmd_groupeRow this[int index] {
                get {
                    return ((crmd_groupeRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_groupeRow(crmd_groupeRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_groupeRow Newcrmd_groupeRow() {
                return ((crmd_groupeRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_groupeDataTable cln = ((crmd_groupeDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_groupeDataTable();
            }
            
            internal void InitVars() {
                this.columnid_groupe = base.Columns["id_groupe"];
                this.columnid_env = base.Columns["id_env"];
            }
            
            private void InitClass() {
                this.columnid_groupe = new global::System.Data.DataColumn("id_groupe", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_groupe);
                this.columnid_env = new global::System.Data.DataColumn("id_env", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_groupeRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmd_groupeRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_groupeRow : global::System.Data.DataRow {
            
            private crmd_groupeDataTable tablecrmd_groupe;
            
            internal crmd_groupeRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_groupe = ((crmd_groupeDataTable)(this.Table));
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_groupeRowChangeEvent : global::System.EventArgs {
            
            private crmd_groupeRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_groupeRowChangeEvent(crmd_groupeRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_groupeRow Row {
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
