#pragma warning disable 1591
// Generated from the parts' uses of dsRegistre0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsRegistre0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsRegistre0 : global::System.Data.DataSet {
        
        private crms_registreDataTable tablecrms_registre;
        
        public dsRegistre0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crms_registreDataTable crms_registre {
            get {
                return this.tablecrms_registre;
            }
        }
        
        /// <summary>Valeur de la clé lue dans crms_registre, ou la valeur par défaut si la clé est absente ou vide.</summary>
        public string ReadKey(string p_Cle, string p_Defaut) {
            crms_registreRow row = this.crms_registre.FindBycle(p_Cle);
            if (row == null || row.IsNull(this.crms_registre.valeurColumn)) {
                return p_Defaut;
            }
            return row.valeur;
        }
        
        public override global::System.Data.DataSet Clone() {
            dsRegistre0 cln = ((dsRegistre0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrms_registre = ((crms_registreDataTable)(base.Tables["crms_registre"]));
            if ((this.tablecrms_registre != null)) {
                this.tablecrms_registre.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsRegistre0";
            this.EnforceConstraints = true;
            this.tablecrms_registre = new crms_registreDataTable();
            base.Tables.Add(this.tablecrms_registre);
        }
        
        public delegate void crms_registreRowChangeEventHandler(object sender, crms_registreRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crms_registreDataTable : global::System.Data.TypedTableBase<crms_registreRow> {
            
            private global::System.Data.DataColumn columncle;
            
            private global::System.Data.DataColumn columnvaleur;
            
            public crms_registreDataTable() {
                this.TableName = "crms_registre";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn cleColumn {
                get {
                    return this.columncle;
                }
            }
            
            public global::System.Data.DataColumn valeurColumn {
                get {
                    return this.columnvaleur;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crms_registreRow this[int index] {
                get {
                    return ((crms_registreRow)(this.Rows[index]));
                }
            }
            
            public void Addcrms_registreRow(crms_registreRow row) {
                this.Rows.Add(row);
            }
            
            public crms_registreRow Newcrms_registreRow() {
                return ((crms_registreRow)(this.NewRow()));
            }
            
            public crms_registreRow FindBycle(string cle) {
                return ((crms_registreRow)(this.Rows.Find(new object[] {
                            cle})));
            }
            
            public override global::System.Data.DataTable Clone() {
                crms_registreDataTable cln = ((crms_registreDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crms_registreDataTable();
            }
            
            internal void InitVars() {
                this.columncle = base.Columns["cle"];
                this.columnvaleur = base.Columns["valeur"];
            }
            
            private void InitClass() {
                this.columncle = new global::System.Data.DataColumn("cle", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncle);
                this.columnvaleur = new global::System.Data.DataColumn("valeur", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnvaleur);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columncle}, true));
                this.columncle.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crms_registreRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crms_registreRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crms_registreRow : global::System.Data.DataRow {
            
            private crms_registreDataTable tablecrms_registre;
            
            internal crms_registreRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrms_registre = ((crms_registreDataTable)(this.Table));
            }
            
            public string cle {
                get {
                    try {
                        return ((string)(this[this.tablecrms_registre.cleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cle\' in table \'crms_registre\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_registre.cleColumn] = value;
                }
            }
            
            public string valeur {
                get {
                    try {
                        return ((string)(this[this.tablecrms_registre.valeurColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'valeur\' in table \'crms_registre\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_registre.valeurColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crms_registreRowChangeEvent : global::System.EventArgs {
            
            private crms_registreRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crms_registreRowChangeEvent(crms_registreRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crms_registreRow Row {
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
