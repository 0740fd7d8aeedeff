#pragma warning disable 1591
// Generated from the parts' uses of dsEtapeVente0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsEtapeVente0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsEtapeVente0 : global::System.Data.DataSet {
        
        private crmp_etape_venteDataTable tablecrmp_etape_vente;
        
        public dsEtapeVente0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_etape_venteDataTable crmp_etape_vente {
            get {
                return this.tablecrmp_etape_vente;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsEtapeVente0 cln = ((dsEtapeVente0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmp_etape_vente = ((crmp_etape_venteDataTable)(base.Tables["crmp_etape_vente"]));
            if ((this.tablecrmp_etape_vente != null)) {
                this.tablecrmp_etape_vente.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsEtapeVente0";
            this.EnforceConstraints = true;
            this.tablecrmp_etape_vente = new crmp_etape_venteDataTable();
            base.Tables.Add(this.tablecrmp_etape_vente);
        }
        
        public delegate void crmp_etape_venteRowChangeEventHandler(object sender, crmp_etape_venteRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmp_etape_venteDataTable : global::System.Data.TypedTableBase<crmp_etape_venteRow> {

            private global::System.Data.DataColumn columnid_etape_vente;

            public global::System.Data.DataColumn id_etape_venteColumn {
                get {
                    return this.columnid_etape_vente;
                }
            }

            private global::System.Data.DataColumn columnid_env;

            public global::System.Data.DataColumn id_envColumn {
                get {
                    return this.columnid_env;
                }
            }

            private global::System.Data.DataColumn columnlib_etape_vente;

            public global::System.Data.DataColumn lib_etape_venteColumn {
                get {
                    return this.columnlib_etape_vente;
                }
            }

            private global::System.Data.DataColumn columnnum_ordre;

            public global::System.Data.DataColumn num_ordreColumn {
                get {
                    return this.columnnum_ordre;
                }
            }

            private global::System.Data.DataColumn columnannule;

            public global::System.Data.DataColumn annuleColumn {
                get {
                    return this.columnannule;
                }
            }
            
            public crmp_etape_venteDataTable() {
                this.TableName = "crmp_etape_vente";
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
            
            public crmp_etape_venteRow this[int index] {
                get {
                    return ((crmp_etape_venteRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_etape_venteRow(crmp_etape_venteRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_etape_venteRow Newcrmp_etape_venteRow() {
                return ((crmp_etape_venteRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_etape_venteDataTable cln = ((crmp_etape_venteDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_etape_venteDataTable();
            }
            
            internal void InitVars() {
                this.columnid_etape_vente = base.Columns["id_etape_vente"];
                this.columnid_env = base.Columns["id_env"];
                this.columnlib_etape_vente = base.Columns["lib_etape_vente"];
                this.columnnum_ordre = base.Columns["num_ordre"];
                this.columnannule = base.Columns["annule"];
            }
            
            private void InitClass() {
                this.columnid_etape_vente = new global::System.Data.DataColumn("id_etape_vente", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_etape_vente);
                this.columnid_env = new global::System.Data.DataColumn("id_env", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
                this.columnlib_etape_vente = new global::System.Data.DataColumn("lib_etape_vente", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_etape_vente);
                this.columnnum_ordre = new global::System.Data.DataColumn("num_ordre", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnum_ordre);
                this.columnannule = new global::System.Data.DataColumn("annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannule);
                this.PrimaryKey = new global::System.Data.DataColumn[] {
                        this.columnid_etape_vente
                };
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmp_etape_venteRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_etape_venteRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmp_etape_venteRow : global::System.Data.DataRow {

            public int id_etape_vente {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_etape_vente.id_etape_venteColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_etape_vente\' in table \'crmp_etape_vente\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_etape_vente.id_etape_venteColumn] = value;
                }
            }

            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmp_etape_vente.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmp_etape_vente\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_etape_vente.id_envColumn] = value;
                }
            }

            public string lib_etape_vente {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_etape_vente.lib_etape_venteColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_etape_vente\' in table \'crmp_etape_vente\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_etape_vente.lib_etape_venteColumn] = value;
                }
            }

            public int num_ordre {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_etape_vente.num_ordreColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'num_ordre\' in table \'crmp_etape_vente\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_etape_vente.num_ordreColumn] = value;
                }
            }

            public bool annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmp_etape_vente.annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annule\' in table \'crmp_etape_vente\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_etape_vente.annuleColumn] = value;
                }
            }
            
            private crmp_etape_venteDataTable tablecrmp_etape_vente;
            
            internal crmp_etape_venteRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_etape_vente = ((crmp_etape_venteDataTable)(this.Table));
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmp_etape_venteRowChangeEvent : global::System.EventArgs {
            
            private crmp_etape_venteRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmp_etape_venteRowChangeEvent(crmp_etape_venteRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmp_etape_venteRow Row {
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
