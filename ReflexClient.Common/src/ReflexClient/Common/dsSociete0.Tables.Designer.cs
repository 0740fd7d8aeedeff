#pragma warning disable 1591
// Generated from the parts' uses of dsSociete0.
namespace ReflexClient.Common {
    
    public partial class dsSociete0 : global::System.Data.DataSet {
        
        private complementDataTable tablecomplement;
        
        private crmd_societeDataTable tablecrmd_societe;
        
        public dsSociete0() {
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
        public crmd_societeDataTable crmd_societe {
            get {
                return this.tablecrmd_societe;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsSociete0 cln = ((dsSociete0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecomplement = ((complementDataTable)(base.Tables["complement"]));
            if ((this.tablecomplement != null)) {
                this.tablecomplement.InitVars();
            }
            this.tablecrmd_societe = ((crmd_societeDataTable)(base.Tables["crmd_societe"]));
            if ((this.tablecrmd_societe != null)) {
                this.tablecrmd_societe.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsSociete0";
            this.EnforceConstraints = true;
            this.tablecomplement = new complementDataTable();
            base.Tables.Add(this.tablecomplement);
            this.tablecrmd_societe = new crmd_societeDataTable();
            base.Tables.Add(this.tablecrmd_societe);
        }
        
        public delegate void complementRowChangeEventHandler(object sender, complementRowChangeEvent e);
        
        public delegate void crmd_societeRowChangeEventHandler(object sender, crmd_societeRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class complementDataTable : global::System.Data.TypedTableBase<complementRow> {
            
            private global::System.Data.DataColumn columnid_contact;
            
            private global::System.Data.DataColumn columnnom_prenom_contact;
            
            public complementDataTable() {
                this.TableName = "complement";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_contactColumn {
                get {
                    return this.columnid_contact;
                }
            }
            
            public global::System.Data.DataColumn nom_prenom_contactColumn {
                get {
                    return this.columnnom_prenom_contact;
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
                this.columnid_contact = base.Columns["id_contact"];
                this.columnnom_prenom_contact = base.Columns["nom_prenom_contact"];
            }
            
            private void InitClass() {
                this.columnid_contact = new global::System.Data.DataColumn("id_contact", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_contact);
                this.columnnom_prenom_contact = new global::System.Data.DataColumn("nom_prenom_contact", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnom_prenom_contact);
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
            
            public int id_contact {
                get {
                    try {
                        return ((int)(this[this.tablecomplement.id_contactColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_contact\' in table \'complement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecomplement.id_contactColumn] = value;
                }
            }
            
            public string nom_prenom_contact {
                get {
                    try {
                        return ((string)(this[this.tablecomplement.nom_prenom_contactColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'nom_prenom_contact\' in table \'complement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecomplement.nom_prenom_contactColumn] = value;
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
        public partial class crmd_societeDataTable : global::System.Data.TypedTableBase<crmd_societeRow> {
            
            private global::System.Data.DataColumn columnData;
            
            public event crmd_societeRowChangeEventHandler crmd_societeRowChanging;
            
            public event crmd_societeRowChangeEventHandler crmd_societeRowChanged;
            
            public crmd_societeDataTable() {
                this.TableName = "crmd_societe";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn DataColumn {
                get {
                    return this.columnData;
                }
            }
            
            public global::System.Data.DataColumn id_societeColumn {
                get {
                    return this.columnid_societe;
                }
            }
            
            public global::System.Data.DataColumn id_envColumn {
                get {
                    return this.columnid_env;
                }
            }
            
            public global::System.Data.DataColumn annuleColumn {
                get {
                    return this.columnannule;
                }
            }
            
            public global::System.Data.DataColumn cod_societe_erpColumn {
                get {
                    return this.columncod_societe_erp;
                }
            }
            
            public global::System.Data.DataColumn lib_societeColumn {
                get {
                    return this.columnlib_societe;
                }
            }
            
            public global::System.Data.DataColumn soundexColumn {
                get {
                    return this.columnsoundex;
                }
            }
            
            public global::System.Data.DataColumn adresse_1Column {
                get {
                    return this.columnadresse_1;
                }
            }
            
            public global::System.Data.DataColumn adresse_2Column {
                get {
                    return this.columnadresse_2;
                }
            }
            
            public global::System.Data.DataColumn adresse_3Column {
                get {
                    return this.columnadresse_3;
                }
            }
            
            public global::System.Data.DataColumn code_postalColumn {
                get {
                    return this.columncode_postal;
                }
            }
            
            public global::System.Data.DataColumn code_departem_frColumn {
                get {
                    return this.columncode_departem_fr;
                }
            }
            
            public global::System.Data.DataColumn code_region_frColumn {
                get {
                    return this.columncode_region_fr;
                }
            }
            
            public global::System.Data.DataColumn villeColumn {
                get {
                    return this.columnville;
                }
            }
            
            public global::System.Data.DataColumn etat_provinceColumn {
                get {
                    return this.columnetat_province;
                }
            }
            
            public global::System.Data.DataColumn cod_paysColumn {
                get {
                    return this.columncod_pays;
                }
            }
            
            public global::System.Data.DataColumn teleph_principColumn {
                get {
                    return this.columnteleph_princip;
                }
            }
            
            public global::System.Data.DataColumn teleph_secondColumn {
                get {
                    return this.columnteleph_second;
                }
            }
            
            public global::System.Data.DataColumn faxColumn {
                get {
                    return this.columnfax;
                }
            }
            
            public global::System.Data.DataColumn emailColumn {
                get {
                    return this.columnemail;
                }
            }
            
            public global::System.Data.DataColumn site_webColumn {
                get {
                    return this.columnsite_web;
                }
            }
            
            public global::System.Data.DataColumn id_groupeColumn {
                get {
                    return this.columnid_groupe;
                }
            }
            
            public global::System.Data.DataColumn memo_groupeColumn {
                get {
                    return this.columnmemo_groupe;
                }
            }
            
            public global::System.Data.DataColumn id_type_relationColumn {
                get {
                    return this.columnid_type_relation;
                }
            }
            
            public global::System.Data.DataColumn id_forme_juridiqueColumn {
                get {
                    return this.columnid_forme_juridique;
                }
            }
            
            public global::System.Data.DataColumn id_ambianceColumn {
                get {
                    return this.columnid_ambiance;
                }
            }
            
            public global::System.Data.DataColumn id_potentielColumn {
                get {
                    return this.columnid_potentiel;
                }
            }
            
            public global::System.Data.DataColumn id_dern_etatColumn {
                get {
                    return this.columnid_dern_etat;
                }
            }
            
            public global::System.Data.DataColumn id_sect_geoColumn {
                get {
                    return this.columnid_sect_geo;
                }
            }
            
            public global::System.Data.DataColumn id_categorieColumn {
                get {
                    return this.columnid_categorie;
                }
            }
            
            public global::System.Data.DataColumn id_origineColumn {
                get {
                    return this.columnid_origine;
                }
            }
            
            public global::System.Data.DataColumn mem_origin_contactColumn {
                get {
                    return this.columnmem_origin_contact;
                }
            }
            
            public global::System.Data.DataColumn id_sect_activiteColumn {
                get {
                    return this.columnid_sect_activite;
                }
            }
            
            public global::System.Data.DataColumn id_sect_activite_2Column {
                get {
                    return this.columnid_sect_activite_2;
                }
            }
            
            public global::System.Data.DataColumn id_sect_activite_3Column {
                get {
                    return this.columnid_sect_activite_3;
                }
            }
            
            public global::System.Data.DataColumn mem_sect_activiteColumn {
                get {
                    return this.columnmem_sect_activite;
                }
            }
            
            public global::System.Data.DataColumn id_nafColumn {
                get {
                    return this.columnid_naf;
                }
            }
            
            public global::System.Data.DataColumn cod_sirenColumn {
                get {
                    return this.columncod_siren;
                }
            }
            
            public global::System.Data.DataColumn id_suivi_affaireColumn {
                get {
                    return this.columnid_suivi_affaire;
                }
            }
            
            public global::System.Data.DataColumn id_commercialColumn {
                get {
                    return this.columnid_commercial;
                }
            }
            
            public global::System.Data.DataColumn effectifColumn {
                get {
                    return this.columneffectif;
                }
            }
            
            public global::System.Data.DataColumn dern_ca_connuColumn {
                get {
                    return this.columndern_ca_connu;
                }
            }
            
            public global::System.Data.DataColumn annee_dern_caColumn {
                get {
                    return this.columnannee_dern_ca;
                }
            }
            
            public global::System.Data.DataColumn dern_res_net_connuColumn {
                get {
                    return this.columndern_res_net_connu;
                }
            }
            
            public global::System.Data.DataColumn annee_dern_resColumn {
                get {
                    return this.columnannee_dern_res;
                }
            }
            
            public global::System.Data.DataColumn id_scoreColumn {
                get {
                    return this.columnid_score;
                }
            }
            
            public global::System.Data.DataColumn annee_scoreColumn {
                get {
                    return this.columnannee_score;
                }
            }
            
            public global::System.Data.DataColumn memo_financierColumn {
                get {
                    return this.columnmemo_financier;
                }
            }
            
            public global::System.Data.DataColumn date_creationColumn {
                get {
                    return this.columndate_creation;
                }
            }
            
            public global::System.Data.DataColumn cod_fin_siretColumn {
                get {
                    return this.columncod_fin_siret;
                }
            }
            
            public global::System.Data.DataColumn id_commercial_2Column {
                get {
                    return this.columnid_commercial_2;
                }
            }
            
            public global::System.Data.DataColumn id_commercial_3Column {
                get {
                    return this.columnid_commercial_3;
                }
            }
            
            public global::System.Data.DataColumn montant_plafondColumn {
                get {
                    return this.columnmontant_plafond;
                }
            }
            
            public global::System.Data.DataColumn montant_encoursColumn {
                get {
                    return this.columnmontant_encours;
                }
            }
            
            public global::System.Data.DataColumn id_mode_reglemColumn {
                get {
                    return this.columnid_mode_reglem;
                }
            }
            
            public global::System.Data.DataColumn id_echeanceColumn {
                get {
                    return this.columnid_echeance;
                }
            }
            
            public global::System.Data.DataColumn id_validiteColumn {
                get {
                    return this.columnid_validite;
                }
            }
            
            public global::System.Data.DataColumn id_statut_geocodColumn {
                get {
                    return this.columnid_statut_geocod;
                }
            }
            
            public global::System.Data.DataColumn longitudeColumn {
                get {
                    return this.columnlongitude;
                }
            }
            
            public global::System.Data.DataColumn latitudeColumn {
                get {
                    return this.columnlatitude;
                }
            }
            
            public global::System.Data.DataColumn cod_geo_area_1Column {
                get {
                    return this.columncod_geo_area_1;
                }
            }
            
            public global::System.Data.DataColumn lib_geo_area_1Column {
                get {
                    return this.columnlib_geo_area_1;
                }
            }
            
            public global::System.Data.DataColumn cod_geo_area_2Column {
                get {
                    return this.columncod_geo_area_2;
                }
            }
            
            public global::System.Data.DataColumn lib_geo_area_2Column {
                get {
                    return this.columnlib_geo_area_2;
                }
            }
            
            public global::System.Data.DataColumn cod_geo_area_3Column {
                get {
                    return this.columncod_geo_area_3;
                }
            }
            
            public global::System.Data.DataColumn lib_geo_area_3Column {
                get {
                    return this.columnlib_geo_area_3;
                }
            }
            
            public global::System.Data.DataColumn id_user_creationColumn {
                get {
                    return this.columnid_user_creation;
                }
            }
            
            public global::System.Data.DataColumn id_user_modifColumn {
                get {
                    return this.columnid_user_modif;
                }
            }
            
            public global::System.Data.DataColumn date_modifColumn {
                get {
                    return this.columndate_modif;
                }
            }
            
            public global::System.Data.DataColumn date_consultationColumn {
                get {
                    return this.columndate_consultation;
                }
            }
            
            public global::System.Data.DataColumn favoriColumn {
                get {
                    return this.columnfavori;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmd_societeRow this[int index] {
                get {
                    return ((crmd_societeRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_societeRow(crmd_societeRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_societeRow FindByid_societe(int id_societe) {
                return ((crmd_societeRow)(this.Rows.Find(new object[] {
                            id_societe})));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_societeDataTable cln = ((crmd_societeDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_societeDataTable();
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_societeRow : global::System.Data.DataRow {
            public bool Iscod_fin_siretNull() {
                return this.IsNull(this.tablecrmd_societe.cod_fin_siretColumn);
            }
            
            public bool Iscod_sirenNull() {
                return this.IsNull(this.tablecrmd_societe.cod_sirenColumn);
            }
            
            
            private crmd_societeDataTable tablecrmd_societe;
            
            internal crmd_societeRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_societe = ((crmd_societeDataTable)(this.Table));
            }
            
            public string Data {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.DataColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Data\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.DataColumn] = value;
                }
            }
            
            public int id_societe {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.id_societeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_societe\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_societeColumn] = value;
                }
            }
            
            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_societe.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_envColumn] = value;
                }
            }
            
            public bool annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_societe.annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annule\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.annuleColumn] = value;
                }
            }
            
            public string cod_societe_erp {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.cod_societe_erpColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_societe_erp\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.cod_societe_erpColumn] = value;
                }
            }
            
            public string lib_societe {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.lib_societeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_societe\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.lib_societeColumn] = value;
                }
            }
            
            public string soundex {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.soundexColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'soundex\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.soundexColumn] = value;
                }
            }
            
            public string adresse_1 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.adresse_1Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'adresse_1\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.adresse_1Column] = value;
                }
            }
            
            public string adresse_2 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.adresse_2Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'adresse_2\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.adresse_2Column] = value;
                }
            }
            
            public string adresse_3 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.adresse_3Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'adresse_3\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.adresse_3Column] = value;
                }
            }
            
            public string code_postal {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.code_postalColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'code_postal\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.code_postalColumn] = value;
                }
            }
            
            public string code_departem_fr {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.code_departem_frColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'code_departem_fr\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.code_departem_frColumn] = value;
                }
            }
            
            public string code_region_fr {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.code_region_frColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'code_region_fr\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.code_region_frColumn] = value;
                }
            }
            
            public string ville {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.villeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ville\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.villeColumn] = value;
                }
            }
            
            public string etat_province {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.etat_provinceColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'etat_province\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.etat_provinceColumn] = value;
                }
            }
            
            public string cod_pays {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.cod_paysColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_pays\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.cod_paysColumn] = value;
                }
            }
            
            public string teleph_princip {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.teleph_principColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'teleph_princip\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.teleph_principColumn] = value;
                }
            }
            
            public string teleph_second {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.teleph_secondColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'teleph_second\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.teleph_secondColumn] = value;
                }
            }
            
            public string fax {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.faxColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'fax\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.faxColumn] = value;
                }
            }
            
            public string email {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.emailColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'email\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.emailColumn] = value;
                }
            }
            
            public string site_web {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.site_webColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'site_web\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.site_webColumn] = value;
                }
            }
            
            public int id_groupe {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.id_groupeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_groupe\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_groupeColumn] = value;
                }
            }
            
            public string memo_groupe {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.memo_groupeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'memo_groupe\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.memo_groupeColumn] = value;
                }
            }
            
            public byte id_type_relation {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_societe.id_type_relationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_type_relation\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_type_relationColumn] = value;
                }
            }
            
            public int id_forme_juridique {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.id_forme_juridiqueColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_forme_juridique\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_forme_juridiqueColumn] = value;
                }
            }
            
            public byte id_ambiance {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_societe.id_ambianceColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_ambiance\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_ambianceColumn] = value;
                }
            }
            
            public byte id_potentiel {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_societe.id_potentielColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_potentiel\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_potentielColumn] = value;
                }
            }
            
            public int id_dern_etat {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.id_dern_etatColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_dern_etat\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_dern_etatColumn] = value;
                }
            }
            
            public int id_sect_geo {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.id_sect_geoColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_sect_geo\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_sect_geoColumn] = value;
                }
            }
            
            public int id_categorie {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.id_categorieColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_categorie\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_categorieColumn] = value;
                }
            }
            
            public int id_origine {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.id_origineColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_origine\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_origineColumn] = value;
                }
            }
            
            public string mem_origin_contact {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.mem_origin_contactColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'mem_origin_contact\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.mem_origin_contactColumn] = value;
                }
            }
            
            public int id_sect_activite {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.id_sect_activiteColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_sect_activite\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_sect_activiteColumn] = value;
                }
            }
            
            public int id_sect_activite_2 {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.id_sect_activite_2Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_sect_activite_2\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_sect_activite_2Column] = value;
                }
            }
            
            public int id_sect_activite_3 {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.id_sect_activite_3Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_sect_activite_3\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_sect_activite_3Column] = value;
                }
            }
            
            public string mem_sect_activite {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.mem_sect_activiteColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'mem_sect_activite\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.mem_sect_activiteColumn] = value;
                }
            }
            
            public short id_naf {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_societe.id_nafColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_naf\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_nafColumn] = value;
                }
            }
            
            public string cod_siren {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.cod_sirenColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_siren\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.cod_sirenColumn] = value;
                }
            }
            
            public int id_suivi_affaire {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.id_suivi_affaireColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_suivi_affaire\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_suivi_affaireColumn] = value;
                }
            }
            
            public int id_commercial {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.id_commercialColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_commercial\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_commercialColumn] = value;
                }
            }
            
            public int effectif {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.effectifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'effectif\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.effectifColumn] = value;
                }
            }
            
            public int dern_ca_connu {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.dern_ca_connuColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'dern_ca_connu\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.dern_ca_connuColumn] = value;
                }
            }
            
            public short annee_dern_ca {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_societe.annee_dern_caColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annee_dern_ca\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.annee_dern_caColumn] = value;
                }
            }
            
            public int dern_res_net_connu {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.dern_res_net_connuColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'dern_res_net_connu\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.dern_res_net_connuColumn] = value;
                }
            }
            
            public short annee_dern_res {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_societe.annee_dern_resColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annee_dern_res\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.annee_dern_resColumn] = value;
                }
            }
            
            public byte id_score {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_societe.id_scoreColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_score\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_scoreColumn] = value;
                }
            }
            
            public short annee_score {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_societe.annee_scoreColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annee_score\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.annee_scoreColumn] = value;
                }
            }
            
            public string memo_financier {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.memo_financierColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'memo_financier\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.memo_financierColumn] = value;
                }
            }
            
            public global::System.DateTime date_creation {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_societe.date_creationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_creation\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.date_creationColumn] = value;
                }
            }
            
            public string cod_fin_siret {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.cod_fin_siretColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_fin_siret\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.cod_fin_siretColumn] = value;
                }
            }
            
            public int id_commercial_2 {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.id_commercial_2Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_commercial_2\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_commercial_2Column] = value;
                }
            }
            
            public int id_commercial_3 {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.id_commercial_3Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_commercial_3\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_commercial_3Column] = value;
                }
            }
            
            public int montant_plafond {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.montant_plafondColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'montant_plafond\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.montant_plafondColumn] = value;
                }
            }
            
            public int montant_encours {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.montant_encoursColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'montant_encours\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.montant_encoursColumn] = value;
                }
            }
            
            public int id_mode_reglem {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.id_mode_reglemColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_mode_reglem\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_mode_reglemColumn] = value;
                }
            }
            
            public int id_echeance {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.id_echeanceColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_echeance\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_echeanceColumn] = value;
                }
            }
            
            public int id_validite {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.id_validiteColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_validite\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_validiteColumn] = value;
                }
            }
            
            public byte id_statut_geocod {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_societe.id_statut_geocodColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_statut_geocod\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_statut_geocodColumn] = value;
                }
            }
            
            public int longitude {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.longitudeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'longitude\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.longitudeColumn] = value;
                }
            }
            
            public int latitude {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_societe.latitudeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'latitude\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.latitudeColumn] = value;
                }
            }
            
            public string cod_geo_area_1 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.cod_geo_area_1Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_geo_area_1\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.cod_geo_area_1Column] = value;
                }
            }
            
            public string lib_geo_area_1 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.lib_geo_area_1Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_geo_area_1\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.lib_geo_area_1Column] = value;
                }
            }
            
            public string cod_geo_area_2 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.cod_geo_area_2Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_geo_area_2\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.cod_geo_area_2Column] = value;
                }
            }
            
            public string lib_geo_area_2 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.lib_geo_area_2Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_geo_area_2\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.lib_geo_area_2Column] = value;
                }
            }
            
            public string cod_geo_area_3 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.cod_geo_area_3Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_geo_area_3\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.cod_geo_area_3Column] = value;
                }
            }
            
            public string lib_geo_area_3 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_societe.lib_geo_area_3Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_geo_area_3\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.lib_geo_area_3Column] = value;
                }
            }
            
            public short id_user_creation {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_societe.id_user_creationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user_creation\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_user_creationColumn] = value;
                }
            }
            
            public short id_user_modif {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_societe.id_user_modifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user_modif\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.id_user_modifColumn] = value;
                }
            }
            
            public global::System.DateTime date_modif {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_societe.date_modifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_modif\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.date_modifColumn] = value;
                }
            }
            
            public global::System.DateTime date_consultation {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_societe.date_consultationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_consultation\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.date_consultationColumn] = value;
                }
            }
            
            public bool favori {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_societe.favoriColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'favori\' in table \'crmd_societe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_societe.favoriColumn] = value;
                }
            }
            
            public bool Iscod_societe_erpNull() {
                return this.IsNull(this.tablecrmd_societe.cod_societe_erpColumn);
            }
            
            public bool Iscode_departem_frNull() {
                return this.IsNull(this.tablecrmd_societe.code_departem_frColumn);
            }
            
            public bool Iscode_region_frNull() {
                return this.IsNull(this.tablecrmd_societe.code_region_frColumn);
            }
            
            public bool IsemailNull() {
                return this.IsNull(this.tablecrmd_societe.emailColumn);
            }
            
            public bool Issite_webNull() {
                return this.IsNull(this.tablecrmd_societe.site_webColumn);
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_societeRowChangeEvent : global::System.EventArgs {
            
            private crmd_societeRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_societeRowChangeEvent(crmd_societeRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_societeRow Row {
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
