#pragma warning disable 1591
// Generated from the parts' uses of dsOpport0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsOpport0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsOpport0 : global::System.Data.DataSet {
        
        private crmd_opport_infoDataTable tablecrmd_opport_info;
        
        public dsOpport0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_opport_infoDataTable crmd_opport_info {
            get {
                return this.tablecrmd_opport_info;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsOpport0 cln = ((dsOpport0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmd_opport_info = ((crmd_opport_infoDataTable)(base.Tables["crmd_opport_info"]));
            if ((this.tablecrmd_opport_info != null)) {
                this.tablecrmd_opport_info.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsOpport0";
            this.EnforceConstraints = true;
            this.tablecrmd_opport_info = new crmd_opport_infoDataTable();
            base.Tables.Add(this.tablecrmd_opport_info);
        }
        
        public delegate void crmd_opport_infoRowChangeEventHandler(object sender, crmd_opport_infoRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_opport_infoDataTable : global::System.Data.TypedTableBase<crmd_opport_infoRow> {
            private global::System.Data.DataColumn columnmemo_origine;
            
            public global::System.Data.DataColumn memo_origineColumn {
                get {
                    return this.columnmemo_origine;
                }
            }
            
            private global::System.Data.DataColumn columnid_user_modif;
            
            public global::System.Data.DataColumn id_user_modifColumn {
                get {
                    return this.columnid_user_modif;
                }
            }
            
            private global::System.Data.DataColumn columnid_user_creation;
            
            public global::System.Data.DataColumn id_user_creationColumn {
                get {
                    return this.columnid_user_creation;
                }
            }
            
            private global::System.Data.DataColumn columnid_projet;
            
            public global::System.Data.DataColumn id_projetColumn {
                get {
                    return this.columnid_projet;
                }
            }
            
            private global::System.Data.DataColumn columnid_user_resp;
            
            public global::System.Data.DataColumn id_user_respColumn {
                get {
                    return this.columnid_user_resp;
                }
            }
            
            private global::System.Data.DataColumn columnid_contact;
            
            public global::System.Data.DataColumn id_contactColumn {
                get {
                    return this.columnid_contact;
                }
            }
            
            private global::System.Data.DataColumn columnid_etablissement;
            
            public global::System.Data.DataColumn id_etablissementColumn {
                get {
                    return this.columnid_etablissement;
                }
            }
            
            private global::System.Data.DataColumn columnannule;
            
            public global::System.Data.DataColumn annuleColumn {
                get {
                    return this.columnannule;
                }
            }
            

            private global::System.Data.DataColumn columnid_env;

            public global::System.Data.DataColumn id_envColumn {
                get {
                    return this.columnid_env;
                }
            }
            
            private global::System.Data.DataColumn columndate_cloture;
            
            private global::System.Data.DataColumn columnid_etape_courante;
            
            private global::System.Data.DataColumn columnid_etat_opport;
            
            private global::System.Data.DataColumn columnid_motif_cloture;
            
            private global::System.Data.DataColumn columnid_opport;
            
            private global::System.Data.DataColumn columnid_scenario_vente;
            
            private global::System.Data.DataColumn columnid_societe;
            
            private global::System.Data.DataColumn columnobjet;
            
            public crmd_opport_infoDataTable() {
                this.TableName = "crmd_opport_info";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn date_clotureColumn {
                get {
                    return this.columndate_cloture;
                }
            }
            
            public global::System.Data.DataColumn id_etape_couranteColumn {
                get {
                    return this.columnid_etape_courante;
                }
            }
            
            public global::System.Data.DataColumn id_etat_opportColumn {
                get {
                    return this.columnid_etat_opport;
                }
            }
            
            public global::System.Data.DataColumn id_motif_clotureColumn {
                get {
                    return this.columnid_motif_cloture;
                }
            }
            
            public global::System.Data.DataColumn id_opportColumn {
                get {
                    return this.columnid_opport;
                }
            }
            
            public global::System.Data.DataColumn id_scenario_venteColumn {
                get {
                    return this.columnid_scenario_vente;
                }
            }
            
            public global::System.Data.DataColumn id_societeColumn {
                get {
                    return this.columnid_societe;
                }
            }
            
            public global::System.Data.DataColumn objetColumn {
                get {
                    return this.columnobjet;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmd_opport_infoRow this[int index] {
                get {
                    return ((crmd_opport_infoRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_opport_infoRow(crmd_opport_infoRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_opport_infoRow Newcrmd_opport_infoRow() {
                return ((crmd_opport_infoRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_opport_infoDataTable cln = ((crmd_opport_infoDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_opport_infoDataTable();
            }
            
            internal void InitVars() {
                this.columnmemo_origine = base.Columns["memo_origine"];
                this.columnid_user_modif = base.Columns["id_user_modif"];
                this.columnid_user_creation = base.Columns["id_user_creation"];
                this.columnid_projet = base.Columns["id_projet"];
                this.columnid_user_resp = base.Columns["id_user_resp"];
                this.columnid_contact = base.Columns["id_contact"];
                this.columnid_etablissement = base.Columns["id_etablissement"];
                this.columnannule = base.Columns["annule"];
                this.columndate_cloture = base.Columns["date_cloture"];
                this.columnid_etape_courante = base.Columns["id_etape_courante"];
                this.columnid_etat_opport = base.Columns["id_etat_opport"];
                this.columnid_motif_cloture = base.Columns["id_motif_cloture"];
                this.columnid_opport = base.Columns["id_opport"];
                this.columnid_scenario_vente = base.Columns["id_scenario_vente"];
                this.columnid_societe = base.Columns["id_societe"];
                this.columnobjet = base.Columns["objet"];
                this.columnid_env = base.Columns["id_env"];
            }
            
            private void InitClass() {
                this.columnmemo_origine = new global::System.Data.DataColumn("memo_origine", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmemo_origine);
                this.columnid_user_modif = new global::System.Data.DataColumn("id_user_modif", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_modif);
                this.columnid_user_creation = new global::System.Data.DataColumn("id_user_creation", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_creation);
                this.columnid_projet = new global::System.Data.DataColumn("id_projet", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_projet);
                this.columnid_user_resp = new global::System.Data.DataColumn("id_user_resp", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_resp);
                this.columnid_contact = new global::System.Data.DataColumn("id_contact", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_contact);
                this.columnid_etablissement = new global::System.Data.DataColumn("id_etablissement", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_etablissement);
                this.columnannule = new global::System.Data.DataColumn("annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannule);
                this.columndate_cloture = new global::System.Data.DataColumn("date_cloture", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_cloture);
                this.columnid_etape_courante = new global::System.Data.DataColumn("id_etape_courante", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_etape_courante);
                this.columnid_etat_opport = new global::System.Data.DataColumn("id_etat_opport", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_etat_opport);
                this.columnid_motif_cloture = new global::System.Data.DataColumn("id_motif_cloture", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_motif_cloture);
                this.columnid_opport = new global::System.Data.DataColumn("id_opport", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_opport);
                this.columnid_scenario_vente = new global::System.Data.DataColumn("id_scenario_vente", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_scenario_vente);
                this.columnid_societe = new global::System.Data.DataColumn("id_societe", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_societe);
                this.columnobjet = new global::System.Data.DataColumn("objet", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnobjet);
                this.columnid_env = new global::System.Data.DataColumn("id_env", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_opport_infoRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmd_opport_infoRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_opport_infoRow : global::System.Data.DataRow {
            public bool Isid_motif_clotureNull() {
                return this.IsNull(this.tablecrmd_opport_info.id_motif_clotureColumn);
            }
            
            public bool Isdate_clotureNull() {
                return this.IsNull(this.tablecrmd_opport_info.date_clotureColumn);
            }
            
            public string memo_origine {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_opport_info.memo_origineColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'memo_origine\' in table \'crmd_opport_info\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_info.memo_origineColumn] = value;
                }
            }
            
            public int id_user_modif {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_info.id_user_modifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user_modif\' in table \'crmd_opport_info\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_info.id_user_modifColumn] = value;
                }
            }
            
            public int id_user_creation {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_info.id_user_creationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user_creation\' in table \'crmd_opport_info\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_info.id_user_creationColumn] = value;
                }
            }
            
            public int id_projet {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_info.id_projetColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_projet\' in table \'crmd_opport_info\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_info.id_projetColumn] = value;
                }
            }
            
            public int id_user_resp {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_info.id_user_respColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user_resp\' in table \'crmd_opport_info\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_info.id_user_respColumn] = value;
                }
            }
            
            public int id_contact {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_info.id_contactColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_contact\' in table \'crmd_opport_info\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_info.id_contactColumn] = value;
                }
            }
            
            public int id_etablissement {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_info.id_etablissementColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_etablissement\' in table \'crmd_opport_info\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_info.id_etablissementColumn] = value;
                }
            }
            
            public bool annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_opport_info.annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annule\' in table \'crmd_opport_info\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_info.annuleColumn] = value;
                }
            }
            

            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_opport_info.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmd_opport_info\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_info.id_envColumn] = value;
                }
            }
            
            private crmd_opport_infoDataTable tablecrmd_opport_info;
            
            internal crmd_opport_infoRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_opport_info = ((crmd_opport_infoDataTable)(this.Table));
            }
            
            public global::System.DateTime date_cloture {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_opport_info.date_clotureColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_cloture\' in table \'crmd_opport_info\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_info.date_clotureColumn] = value;
                }
            }
            
            public int id_etape_courante {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_info.id_etape_couranteColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_etape_courante\' in table \'crmd_opport_info\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_info.id_etape_couranteColumn] = value;
                }
            }
            
            public int id_etat_opport {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_info.id_etat_opportColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_etat_opport\' in table \'crmd_opport_info\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_info.id_etat_opportColumn] = value;
                }
            }
            
            public int id_motif_cloture {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_info.id_motif_clotureColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_motif_cloture\' in table \'crmd_opport_info\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_info.id_motif_clotureColumn] = value;
                }
            }
            
            public int id_opport {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_info.id_opportColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_opport\' in table \'crmd_opport_info\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_info.id_opportColumn] = value;
                }
            }
            
            public int id_scenario_vente {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_info.id_scenario_venteColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_scenario_vente\' in table \'crmd_opport_info\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_info.id_scenario_venteColumn] = value;
                }
            }
            
            public int id_societe {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_opport_info.id_societeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_societe\' in table \'crmd_opport_info\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_info.id_societeColumn] = value;
                }
            }
            
            public string objet {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_opport_info.objetColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'objet\' in table \'crmd_opport_info\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_opport_info.objetColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_opport_infoRowChangeEvent : global::System.EventArgs {
            
            private crmd_opport_infoRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_opport_infoRowChangeEvent(crmd_opport_infoRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_opport_infoRow Row {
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
