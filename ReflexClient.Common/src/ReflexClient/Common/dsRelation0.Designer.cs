#pragma warning disable 1591
// Generated from the parts' uses of dsRelation0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsRelation0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsRelation0 : global::System.Data.DataSet {
        
        private crmp_relationDataTable tablecrmp_relation;
        
        public dsRelation0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_relationDataTable crmp_relation {
            get {
                return this.tablecrmp_relation;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsRelation0 cln = ((dsRelation0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmp_relation = ((crmp_relationDataTable)(base.Tables["crmp_relation"]));
            if ((this.tablecrmp_relation != null)) {
                this.tablecrmp_relation.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsRelation0";
            this.EnforceConstraints = true;
            this.tablecrmp_relation = new crmp_relationDataTable();
            base.Tables.Add(this.tablecrmp_relation);
        }
        
        public delegate void crmp_relationRowChangeEventHandler(object sender, crmp_relationRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmp_relationDataTable : global::System.Data.TypedTableBase<crmp_relationRow> {
            
            private global::System.Data.DataColumn columnid_relation;
            
            private global::System.Data.DataColumn columnlib_relation;
            
            private global::System.Data.DataColumn columnnum_icone;
            
            public crmp_relationDataTable() {
                this.TableName = "crmp_relation";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_relationColumn {
                get {
                    return this.columnid_relation;
                }
            }
            
            public global::System.Data.DataColumn lib_relationColumn {
                get {
                    return this.columnlib_relation;
                }
            }
            
            public global::System.Data.DataColumn num_iconeColumn {
                get {
                    return this.columnnum_icone;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmp_relationRow this[int index] {
                get {
                    return ((crmp_relationRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_relationRow(crmp_relationRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_relationRow Newcrmp_relationRow() {
                return ((crmp_relationRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_relationDataTable cln = ((crmp_relationDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_relationDataTable();
            }
            
            internal void InitVars() {
                this.columnid_relation = base.Columns["id_relation"];
                this.columnlib_relation = base.Columns["lib_relation"];
                this.columnnum_icone = base.Columns["num_icone"];
            }
            
            private void InitClass() {
                this.columnid_relation = new global::System.Data.DataColumn("id_relation", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_relation);
                this.columnlib_relation = new global::System.Data.DataColumn("lib_relation", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_relation);
                this.columnnum_icone = new global::System.Data.DataColumn("num_icone", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnum_icone);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnid_relation}, true));
                this.columnid_relation.AllowDBNull = false;
            }
            
            public crmp_relationRow FindByid_relation(int id_relation) {
                return ((crmp_relationRow)(this.Rows.Find(new object[] {
                            id_relation})));
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmp_relationRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_relationRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmp_relationRow : global::System.Data.DataRow {
            
            private crmp_relationDataTable tablecrmp_relation;
            
            internal crmp_relationRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_relation = ((crmp_relationDataTable)(this.Table));
            }
            
            public int id_relation {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_relation.id_relationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_relation\' in table \'crmp_relation\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_relation.id_relationColumn] = value;
                }
            }
            
            public string lib_relation {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_relation.lib_relationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_relation\' in table \'crmp_relation\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_relation.lib_relationColumn] = value;
                }
            }
            
            public int num_icone {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_relation.num_iconeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'num_icone\' in table \'crmp_relation\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_relation.num_iconeColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmp_relationRowChangeEvent : global::System.EventArgs {
            
            private crmp_relationRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmp_relationRowChangeEvent(crmp_relationRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmp_relationRow Row {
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
