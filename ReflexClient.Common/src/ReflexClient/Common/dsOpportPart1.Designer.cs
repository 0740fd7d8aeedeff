#pragma warning disable 1591
// Generated from the parts' uses of dsOpportPart1.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsOpportPart1")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsOpportPart1 : global::System.Data.DataSet {
        
        private crmd_opport_partDataTable tablecrmd_opport_part;
        
        public dsOpportPart1() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_opport_partDataTable crmd_opport_part {
            get {
                return this.tablecrmd_opport_part;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsOpportPart1 cln = ((dsOpportPart1)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmd_opport_part = ((crmd_opport_partDataTable)(base.Tables["crmd_opport_part"]));
            if ((this.tablecrmd_opport_part != null)) {
                this.tablecrmd_opport_part.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsOpportPart1";
            this.EnforceConstraints = true;
            this.tablecrmd_opport_part = new crmd_opport_partDataTable();
            base.Tables.Add(this.tablecrmd_opport_part);
        }
        
        public delegate void crmd_opport_partRowChangeEventHandler(object sender, crmd_opport_partRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_opport_partDataTable : global::System.Data.TypedTableBase<crmd_opport_partRow> {

            private global::System.Data.DataColumn columnmemo_part;

            public global::System.Data.DataColumn memo_partColumn {
                get {
                    return this.columnmemo_part;
                }
            }
            
            private global::System.Data.DataColumn columnid_opport_part;
            
            private global::System.Data.DataColumn columnlib_societe;
            
            public crmd_opport_partDataTable() {
                this.TableName = "crmd_opport_part";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_opport_partColumn {
                get {
                    return this.columnid_opport_part;
                }
            }
            
            public global::System.Data.DataColumn lib_societeColumn {
                get {
                    return this.columnlib_societe;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmd_opport_partRow this[int index] {
                get {
                    return ((crmd_opport_partRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_opport_partRow(crmd_opport_partRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_opport_partRow Newcrmd_opport_partRow() {
                return ((crmd_opport_partRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_opport_partDataTable cln = ((crmd_opport_partDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_opport_partDataTable();
            }
            
            internal void InitVars() {
                this.columnid_opport_part = base.Columns["id_opport_part"];
                this.columnlib_societe = base.Columns["lib_societe"];
                this.columnmemo_part = base.Columns["memo_part"];
            }
            
            private void InitClass() {
                this.columnid_opport_part = new global::System.Data.DataColumn("id_opport_part", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_opport_part);
                this.columnlib_societe = new global::System.Data.DataColumn("lib_societe", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_societe);
                this.columnmemo_part = new global::System.Data.DataColumn("memo_part", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmemo_part);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_opport_partRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmd_opport_partRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_opport_partRow : global::System.Data.DataRow {

            public string memo_part {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_opport_part.memo_partColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'memo_part\' in table \'crmd_opport_part\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_part.memo_partColumn] = value;
                }
            }
            
            private crmd_opport_partDataTable tablecrmd_opport_part;
            
            internal crmd_opport_partRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_opport_part = ((crmd_opport_partDataTable)(this.Table));
            }
            
            public int id_opport_part {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_part.id_opport_partColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_opport_part\' in table \'crmd_opport_part\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_part.id_opport_partColumn] = value;
                }
            }
            
            public string lib_societe {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_opport_part.lib_societeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_societe\' in table \'crmd_opport_part\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_part.lib_societeColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_opport_partRowChangeEvent : global::System.EventArgs {
            
            private crmd_opport_partRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_opport_partRowChangeEvent(crmd_opport_partRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_opport_partRow Row {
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
