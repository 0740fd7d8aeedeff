#pragma warning disable 1591
// Generated from the parts' uses of dsScenarioDet1.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsScenarioDet1")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsScenarioDet1 : global::System.Data.DataSet {
        
        private crmp_scenario_detDataTable tablecrmp_scenario_det;
        
        public dsScenarioDet1() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_scenario_detDataTable crmp_scenario_det {
            get {
                return this.tablecrmp_scenario_det;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsScenarioDet1 cln = ((dsScenarioDet1)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmp_scenario_det = ((crmp_scenario_detDataTable)(base.Tables["crmp_scenario_det"]));
            if ((this.tablecrmp_scenario_det != null)) {
                this.tablecrmp_scenario_det.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsScenarioDet1";
            this.EnforceConstraints = true;
            this.tablecrmp_scenario_det = new crmp_scenario_detDataTable();
            base.Tables.Add(this.tablecrmp_scenario_det);
        }
        
        public delegate void crmp_scenario_detRowChangeEventHandler(object sender, crmp_scenario_detRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmp_scenario_detDataTable : global::System.Data.TypedTableBase<crmp_scenario_detRow> {

            private global::System.Data.DataColumn columnid_env;

            public global::System.Data.DataColumn id_envColumn {
                get {
                    return this.columnid_env;
                }
            }

            private global::System.Data.DataColumn columnid_scenario_vente;

            public global::System.Data.DataColumn id_scenario_venteColumn {
                get {
                    return this.columnid_scenario_vente;
                }
            }

            private global::System.Data.DataColumn columnid_etape_vente;

            public global::System.Data.DataColumn id_etape_venteColumn {
                get {
                    return this.columnid_etape_vente;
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
            
            public crmp_scenario_detDataTable() {
                this.TableName = "crmp_scenario_det";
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
            
            public crmp_scenario_detRow this[int index] {
                get {
                    return ((crmp_scenario_detRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_scenario_detRow(crmp_scenario_detRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_scenario_detRow Newcrmp_scenario_detRow() {
                return ((crmp_scenario_detRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_scenario_detDataTable cln = ((crmp_scenario_detDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_scenario_detDataTable();
            }
            
            internal void InitVars() {
                this.columnid_env = base.Columns["id_env"];
                this.columnid_scenario_vente = base.Columns["id_scenario_vente"];
                this.columnid_etape_vente = base.Columns["id_etape_vente"];
                this.columnlib_etape_vente = base.Columns["lib_etape_vente"];
                this.columnnum_ordre = base.Columns["num_ordre"];
            }
            
            private void InitClass() {
                this.columnid_env = new global::System.Data.DataColumn("id_env", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
                this.columnid_scenario_vente = new global::System.Data.DataColumn("id_scenario_vente", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_scenario_vente);
                this.columnid_etape_vente = new global::System.Data.DataColumn("id_etape_vente", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_etape_vente);
                this.columnlib_etape_vente = new global::System.Data.DataColumn("lib_etape_vente", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_etape_vente);
                this.columnnum_ordre = new global::System.Data.DataColumn("num_ordre", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnum_ordre);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmp_scenario_detRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_scenario_detRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmp_scenario_detRow : global::System.Data.DataRow {

            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmp_scenario_det.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmp_scenario_det\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_scenario_det.id_envColumn] = value;
                }
            }

            public byte id_scenario_vente {
                get {
                    try {
                        return ((byte)(this[this.tablecrmp_scenario_det.id_scenario_venteColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_scenario_vente\' in table \'crmp_scenario_det\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_scenario_det.id_scenario_venteColumn] = value;
                }
            }

            public int id_etape_vente {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_scenario_det.id_etape_venteColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_etape_vente\' in table \'crmp_scenario_det\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_scenario_det.id_etape_venteColumn] = value;
                }
            }

            public string lib_etape_vente {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_scenario_det.lib_etape_venteColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_etape_vente\' in table \'crmp_scenario_det\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_scenario_det.lib_etape_venteColumn] = value;
                }
            }

            public int num_ordre {
                get {
                    try {
                        return ((int)(this[this.tablecrmp_scenario_det.num_ordreColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'num_ordre\' in table \'crmp_scenario_det\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_scenario_det.num_ordreColumn] = value;
                }
            }
            
            private crmp_scenario_detDataTable tablecrmp_scenario_det;
            
            internal crmp_scenario_detRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_scenario_det = ((crmp_scenario_detDataTable)(this.Table));
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmp_scenario_detRowChangeEvent : global::System.EventArgs {
            
            private crmp_scenario_detRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmp_scenario_detRowChangeEvent(crmp_scenario_detRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmp_scenario_detRow Row {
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
