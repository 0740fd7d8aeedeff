#pragma warning disable 1591
// Generated from the parts' uses of dsSysRegistre0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsSysRegistre0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsSysRegistre0 : global::System.Data.DataSet {
        
        private sys_registreDataTable tablesys_registre;
        
        public dsSysRegistre0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public sys_registreDataTable sys_registre {
            get {
                return this.tablesys_registre;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsSysRegistre0 cln = ((dsSysRegistre0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablesys_registre = ((sys_registreDataTable)(base.Tables["sys_registre"]));
            if ((this.tablesys_registre != null)) {
                this.tablesys_registre.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsSysRegistre0";
            this.EnforceConstraints = true;
            this.tablesys_registre = new sys_registreDataTable();
            base.Tables.Add(this.tablesys_registre);
        }
        
        public delegate void sys_registreRowChangeEventHandler(object sender, sys_registreRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class sys_registreDataTable : global::System.Data.TypedTableBase<sys_registreRow> {

            private global::System.Data.DataColumn columnchapitre;

            public global::System.Data.DataColumn chapitreColumn {
                get {
                    return this.columnchapitre;
                }
            }

            private global::System.Data.DataColumn columnsous_chapitre;

            public global::System.Data.DataColumn sous_chapitreColumn {
                get {
                    return this.columnsous_chapitre;
                }
            }

            private global::System.Data.DataColumn columncle;

            public global::System.Data.DataColumn cleColumn {
                get {
                    return this.columncle;
                }
            }

            private global::System.Data.DataColumn columnvaleur;

            public global::System.Data.DataColumn valeurColumn {
                get {
                    return this.columnvaleur;
                }
            }
            
            public sys_registreDataTable() {
                this.TableName = "sys_registre";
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
            
            public sys_registreRow this[int index] {
                get {
                    return ((sys_registreRow)(this.Rows[index]));
                }
            }
            
            public void Addsys_registreRow(sys_registreRow row) {
                this.Rows.Add(row);
            }
            
            public sys_registreRow Newsys_registreRow() {
                return ((sys_registreRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                sys_registreDataTable cln = ((sys_registreDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new sys_registreDataTable();
            }
            
            internal void InitVars() {
                this.columnchapitre = base.Columns["chapitre"];
                this.columnsous_chapitre = base.Columns["sous_chapitre"];
                this.columncle = base.Columns["cle"];
                this.columnvaleur = base.Columns["valeur"];
            }
            
            private void InitClass() {
                this.columnchapitre = new global::System.Data.DataColumn("chapitre", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnchapitre);
                this.columnsous_chapitre = new global::System.Data.DataColumn("sous_chapitre", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsous_chapitre);
                this.columncle = new global::System.Data.DataColumn("cle", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncle);
                this.columnvaleur = new global::System.Data.DataColumn("valeur", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnvaleur);
                this.PrimaryKey = new global::System.Data.DataColumn[] {
                        this.columnchapitre,
                        this.columnsous_chapitre,
                        this.columncle
                };
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new sys_registreRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(sys_registreRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class sys_registreRow : global::System.Data.DataRow {

            public string chapitre {
                get {
                    try {
                        return ((string)(this[this.tablesys_registre.chapitreColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'chapitre\' in table \'sys_registre\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablesys_registre.chapitreColumn] = value;
                }
            }

            public string sous_chapitre {
                get {
                    try {
                        return ((string)(this[this.tablesys_registre.sous_chapitreColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'sous_chapitre\' in table \'sys_registre\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablesys_registre.sous_chapitreColumn] = value;
                }
            }

            public string cle {
                get {
                    try {
                        return ((string)(this[this.tablesys_registre.cleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cle\' in table \'sys_registre\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablesys_registre.cleColumn] = value;
                }
            }

            public string valeur {
                get {
                    try {
                        return ((string)(this[this.tablesys_registre.valeurColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'valeur\' in table \'sys_registre\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablesys_registre.valeurColumn] = value;
                }
            }
            
            private sys_registreDataTable tablesys_registre;
            
            internal sys_registreRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablesys_registre = ((sys_registreDataTable)(this.Table));
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class sys_registreRowChangeEvent : global::System.EventArgs {
            
            private sys_registreRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public sys_registreRowChangeEvent(sys_registreRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public sys_registreRow Row {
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
