#pragma warning disable 1591
// Generated from the parts' uses of dsOpportEtape0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsOpportEtape0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsOpportEtape0 : global::System.Data.DataSet {
        
        private complementDataTable tablecomplement;
        
        private crmd_opport_etapeDataTable tablecrmd_opport_etape;
        
        public dsOpportEtape0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public complementDataTable complement {
            get {
                return this.tablecomplement;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_opport_etapeDataTable crmd_opport_etape {
            get {
                return this.tablecrmd_opport_etape;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsOpportEtape0 cln = ((dsOpportEtape0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecomplement = ((complementDataTable)(base.Tables["complement"]));
            if ((this.tablecomplement != null)) {
                this.tablecomplement.InitVars();
            }
            this.tablecrmd_opport_etape = ((crmd_opport_etapeDataTable)(base.Tables["crmd_opport_etape"]));
            if ((this.tablecrmd_opport_etape != null)) {
                this.tablecrmd_opport_etape.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsOpportEtape0";
            this.EnforceConstraints = true;
            this.tablecomplement = new complementDataTable();
            base.Tables.Add(this.tablecomplement);
            this.tablecrmd_opport_etape = new crmd_opport_etapeDataTable();
            base.Tables.Add(this.tablecrmd_opport_etape);
        }
        
        public delegate void complementRowChangeEventHandler(object sender, complementRowChangeEvent e);
        
        public delegate void crmd_opport_etapeRowChangeEventHandler(object sender, crmd_opport_etapeRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class complementDataTable : global::System.Data.TypedTableBase<complementRow> {
            
            private global::System.Data.DataColumn columnlib_etape_vente;
            
            public complementDataTable() {
                this.TableName = "complement";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn lib_etape_venteColumn {
                get {
                    return this.columnlib_etape_vente;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public complementRow this[int index] {
                get {
                    return ((complementRow)(this.Rows[index]));
                }
            }
            
            public void AddcomplementRow(complementRow row) {
                this.Rows.Add(row);
            }
            
            public complementRow NewcomplementRow() {
                return ((complementRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                complementDataTable cln = ((complementDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new complementDataTable();
            }
            
            internal void InitVars() {
                this.columnlib_etape_vente = base.Columns["lib_etape_vente"];
            }
            
            private void InitClass() {
                this.columnlib_etape_vente = new global::System.Data.DataColumn("lib_etape_vente", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_etape_vente);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new complementRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(complementRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class complementRow : global::System.Data.DataRow {
            
            private complementDataTable tablecomplement;
            
            internal complementRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecomplement = ((complementDataTable)(this.Table));
            }
            
            public string lib_etape_vente {
                get {
                    try {
                        return ((string)(this[this.tablecomplement.lib_etape_venteColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_etape_vente\' in table \'complement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecomplement.lib_etape_venteColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class complementRowChangeEvent : global::System.EventArgs {
            
            private complementRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public complementRowChangeEvent(complementRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public complementRow Row {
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
        public partial class crmd_opport_etapeDataTable : global::System.Data.TypedTableBase<crmd_opport_etapeRow> {

            private global::System.Data.DataColumn columnid_env;

            public global::System.Data.DataColumn id_envColumn {
                get {
                    return this.columnid_env;
                }
            }

            private global::System.Data.DataColumn columnid_opport;

            public global::System.Data.DataColumn id_opportColumn {
                get {
                    return this.columnid_opport;
                }
            }
            
            private global::System.Data.DataColumn columndate_deb_etape;
            
            private global::System.Data.DataColumn columndate_echean_etape;
            
            private global::System.Data.DataColumn columndate_sign_prevue;
            
            private global::System.Data.DataColumn columnid_etape_vente;
            
            private global::System.Data.DataColumn columnid_opport_etape;
            
            private global::System.Data.DataColumn columnindicateur;
            
            private global::System.Data.DataColumn columnindicateur_pondere;
            
            private global::System.Data.DataColumn columnmarge;
            
            private global::System.Data.DataColumn columnmarge_pondere;
            
            private global::System.Data.DataColumn columnmemo_etape;
            
            private global::System.Data.DataColumn columnmontant;
            
            private global::System.Data.DataColumn columnmontant_pondere;
            
            private global::System.Data.DataColumn columnprix_mille;
            
            private global::System.Data.DataColumn columnprobabilite;
            
            public crmd_opport_etapeDataTable() {
                this.TableName = "crmd_opport_etape";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn date_deb_etapeColumn {
                get {
                    return this.columndate_deb_etape;
                }
            }
            
            public global::System.Data.DataColumn date_echean_etapeColumn {
                get {
                    return this.columndate_echean_etape;
                }
            }
            
            public global::System.Data.DataColumn date_sign_prevueColumn {
                get {
                    return this.columndate_sign_prevue;
                }
            }
            
            public global::System.Data.DataColumn id_etape_venteColumn {
                get {
                    return this.columnid_etape_vente;
                }
            }
            
            public global::System.Data.DataColumn id_opport_etapeColumn {
                get {
                    return this.columnid_opport_etape;
                }
            }
            
            public global::System.Data.DataColumn indicateurColumn {
                get {
                    return this.columnindicateur;
                }
            }
            
            public global::System.Data.DataColumn indicateur_pondereColumn {
                get {
                    return this.columnindicateur_pondere;
                }
            }
            
            public global::System.Data.DataColumn margeColumn {
                get {
                    return this.columnmarge;
                }
            }
            
            public global::System.Data.DataColumn marge_pondereColumn {
                get {
                    return this.columnmarge_pondere;
                }
            }
            
            public global::System.Data.DataColumn memo_etapeColumn {
                get {
                    return this.columnmemo_etape;
                }
            }
            
            public global::System.Data.DataColumn montantColumn {
                get {
                    return this.columnmontant;
                }
            }
            
            public global::System.Data.DataColumn montant_pondereColumn {
                get {
                    return this.columnmontant_pondere;
                }
            }
            
            public global::System.Data.DataColumn prix_milleColumn {
                get {
                    return this.columnprix_mille;
                }
            }
            
            public global::System.Data.DataColumn probabiliteColumn {
                get {
                    return this.columnprobabilite;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmd_opport_etapeRow this[int index] {
                get {
                    return ((crmd_opport_etapeRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_opport_etapeRow(crmd_opport_etapeRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_opport_etapeRow Newcrmd_opport_etapeRow() {
                return ((crmd_opport_etapeRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_opport_etapeDataTable cln = ((crmd_opport_etapeDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_opport_etapeDataTable();
            }
            
            internal void InitVars() {
                this.columndate_deb_etape = base.Columns["date_deb_etape"];
                this.columndate_echean_etape = base.Columns["date_echean_etape"];
                this.columndate_sign_prevue = base.Columns["date_sign_prevue"];
                this.columnid_etape_vente = base.Columns["id_etape_vente"];
                this.columnid_opport_etape = base.Columns["id_opport_etape"];
                this.columnindicateur = base.Columns["indicateur"];
                this.columnindicateur_pondere = base.Columns["indicateur_pondere"];
                this.columnmarge = base.Columns["marge"];
                this.columnmarge_pondere = base.Columns["marge_pondere"];
                this.columnmemo_etape = base.Columns["memo_etape"];
                this.columnmontant = base.Columns["montant"];
                this.columnmontant_pondere = base.Columns["montant_pondere"];
                this.columnprix_mille = base.Columns["prix_mille"];
                this.columnprobabilite = base.Columns["probabilite"];
                this.columnid_env = base.Columns["id_env"];
                this.columnid_opport = base.Columns["id_opport"];
            }
            
            private void InitClass() {
                this.columndate_deb_etape = new global::System.Data.DataColumn("date_deb_etape", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_deb_etape);
                this.columndate_echean_etape = new global::System.Data.DataColumn("date_echean_etape", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_echean_etape);
                this.columndate_sign_prevue = new global::System.Data.DataColumn("date_sign_prevue", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_sign_prevue);
                this.columnid_etape_vente = new global::System.Data.DataColumn("id_etape_vente", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_etape_vente);
                this.columnid_opport_etape = new global::System.Data.DataColumn("id_opport_etape", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_opport_etape);
                this.columnindicateur = new global::System.Data.DataColumn("indicateur", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnindicateur);
                this.columnindicateur_pondere = new global::System.Data.DataColumn("indicateur_pondere", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnindicateur_pondere);
                this.columnmarge = new global::System.Data.DataColumn("marge", typeof(decimal), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmarge);
                this.columnmarge_pondere = new global::System.Data.DataColumn("marge_pondere", typeof(decimal), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmarge_pondere);
                this.columnmemo_etape = new global::System.Data.DataColumn("memo_etape", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmemo_etape);
                this.columnmontant = new global::System.Data.DataColumn("montant", typeof(decimal), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmontant);
                this.columnmontant_pondere = new global::System.Data.DataColumn("montant_pondere", typeof(decimal), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmontant_pondere);
                this.columnprix_mille = new global::System.Data.DataColumn("prix_mille", typeof(decimal), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnprix_mille);
                this.columnprobabilite = new global::System.Data.DataColumn("probabilite", typeof(decimal), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnprobabilite);
                this.columnid_env = new global::System.Data.DataColumn("id_env", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
                this.columnid_opport = new global::System.Data.DataColumn("id_opport", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_opport);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_opport_etapeRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmd_opport_etapeRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_opport_etapeRow : global::System.Data.DataRow {

            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_opport_etape.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmd_opport_etape\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_etape.id_envColumn] = value;
                }
            }

            public int id_opport {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_etape.id_opportColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_opport\' in table \'crmd_opport_etape\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_etape.id_opportColumn] = value;
                }
            }
            
            private crmd_opport_etapeDataTable tablecrmd_opport_etape;
            
            internal crmd_opport_etapeRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_opport_etape = ((crmd_opport_etapeDataTable)(this.Table));
            }
            
            public global::System.DateTime date_deb_etape {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_opport_etape.date_deb_etapeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_deb_etape\' in table \'crmd_opport_etape\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_etape.date_deb_etapeColumn] = value;
                }
            }
            
            public global::System.DateTime date_echean_etape {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_opport_etape.date_echean_etapeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_echean_etape\' in table \'crmd_opport_etape\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_etape.date_echean_etapeColumn] = value;
                }
            }
            
            public global::System.DateTime date_sign_prevue {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_opport_etape.date_sign_prevueColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_sign_prevue\' in table \'crmd_opport_etape\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_etape.date_sign_prevueColumn] = value;
                }
            }
            
            public int id_etape_vente {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_etape.id_etape_venteColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_etape_vente\' in table \'crmd_opport_etape\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_etape.id_etape_venteColumn] = value;
                }
            }
            
            public int id_opport_etape {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_etape.id_opport_etapeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_opport_etape\' in table \'crmd_opport_etape\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_etape.id_opport_etapeColumn] = value;
                }
            }
            
            public string indicateur {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_opport_etape.indicateurColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'indicateur\' in table \'crmd_opport_etape\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_etape.indicateurColumn] = value;
                }
            }
            
            public string indicateur_pondere {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_opport_etape.indicateur_pondereColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'indicateur_pondere\' in table \'crmd_opport_etape\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_etape.indicateur_pondereColumn] = value;
                }
            }
            
            public decimal marge {
                get {
                    try {
                        return ((decimal)(this[this.tablecrmd_opport_etape.margeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'marge\' in table \'crmd_opport_etape\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_etape.margeColumn] = value;
                }
            }
            
            public decimal marge_pondere {
                get {
                    try {
                        return ((decimal)(this[this.tablecrmd_opport_etape.marge_pondereColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'marge_pondere\' in table \'crmd_opport_etape\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_etape.marge_pondereColumn] = value;
                }
            }
            
            public string memo_etape {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_opport_etape.memo_etapeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'memo_etape\' in table \'crmd_opport_etape\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_etape.memo_etapeColumn] = value;
                }
            }
            
            public decimal montant {
                get {
                    try {
                        return ((decimal)(this[this.tablecrmd_opport_etape.montantColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'montant\' in table \'crmd_opport_etape\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_etape.montantColumn] = value;
                }
            }
            
            public decimal montant_pondere {
                get {
                    try {
                        return ((decimal)(this[this.tablecrmd_opport_etape.montant_pondereColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'montant_pondere\' in table \'crmd_opport_etape\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_etape.montant_pondereColumn] = value;
                }
            }
            
            public decimal prix_mille {
                get {
                    try {
                        return ((decimal)(this[this.tablecrmd_opport_etape.prix_milleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'prix_mille\' in table \'crmd_opport_etape\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_etape.prix_milleColumn] = value;
                }
            }
            
            public decimal probabilite {
                get {
                    try {
                        return ((decimal)(this[this.tablecrmd_opport_etape.probabiliteColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'probabilite\' in table \'crmd_opport_etape\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_etape.probabiliteColumn] = value;
                }
            }
            
            public bool Isdate_deb_etapeNull() {
                return this.IsNull(this.tablecrmd_opport_etape.date_deb_etapeColumn);
            }
            
            public bool Isdate_sign_prevueNull() {
                return this.IsNull(this.tablecrmd_opport_etape.date_sign_prevueColumn);
            }
            
            public void Setdate_deb_etapeNull() {
                this[this.tablecrmd_opport_etape.date_deb_etapeColumn] = global::System.Convert.DBNull;
            }
            
            public void Setdate_echean_etapeNull() {
                this[this.tablecrmd_opport_etape.date_echean_etapeColumn] = global::System.Convert.DBNull;
            }
            
            public void Setdate_sign_prevueNull() {
                this[this.tablecrmd_opport_etape.date_sign_prevueColumn] = global::System.Convert.DBNull;
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_opport_etapeRowChangeEvent : global::System.EventArgs {
            
            private crmd_opport_etapeRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_opport_etapeRowChangeEvent(crmd_opport_etapeRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_opport_etapeRow Row {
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
