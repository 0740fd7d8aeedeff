#pragma warning disable 1591
// Generated from the parts' uses of dsEtablissement0.
namespace ReflexClient.Common {
    
    public partial class dsEtablissement0 : global::System.Data.DataSet {
        
        private complementDataTable tablecomplement;
        
        private crmd_etablissementDataTable tablecrmd_etablissement;
        
        public dsEtablissement0() {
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
        public crmd_etablissementDataTable crmd_etablissement {
            get {
                return this.tablecrmd_etablissement;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsEtablissement0 cln = ((dsEtablissement0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecomplement = ((complementDataTable)(base.Tables["complement"]));
            if ((this.tablecomplement != null)) {
                this.tablecomplement.InitVars();
            }
            this.tablecrmd_etablissement = ((crmd_etablissementDataTable)(base.Tables["crmd_etablissement"]));
            if ((this.tablecrmd_etablissement != null)) {
                this.tablecrmd_etablissement.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsEtablissement0";
            this.EnforceConstraints = true;
            this.tablecomplement = new complementDataTable();
            base.Tables.Add(this.tablecomplement);
            this.tablecrmd_etablissement = new crmd_etablissementDataTable();
            base.Tables.Add(this.tablecrmd_etablissement);
        }
        
        public delegate void complementRowChangeEventHandler(object sender, complementRowChangeEvent e);
        
        public delegate void crmd_etablissementRowChangeEventHandler(object sender, crmd_etablissementRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class complementDataTable : global::System.Data.TypedTableBase<complementRow> {
            private global::System.Data.DataColumn columnid_contact_societe;
            
            public global::System.Data.DataColumn id_contact_societeColumn {
                get {
                    return this.columnid_contact_societe;
                }
            }
            
            private global::System.Data.DataColumn columncod_siren;
            
            public global::System.Data.DataColumn cod_sirenColumn {
                get {
                    return this.columncod_siren;
                }
            }
            
            private global::System.Data.DataColumn columnid_contact_etablis;
            
            public global::System.Data.DataColumn id_contact_etablisColumn {
                get {
                    return this.columnid_contact_etablis;
                }
            }
            
            
            private global::System.Data.DataColumn columnnom_prenom_contact_etablis;
            
            public complementDataTable() {
                this.TableName = "complement";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn nom_prenom_contact_etablisColumn {
                get {
                    return this.columnnom_prenom_contact_etablis;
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
                this.columnid_contact_societe = base.Columns["id_contact_societe"];
                this.columncod_siren = base.Columns["cod_siren"];
                this.columnid_contact_etablis = base.Columns["id_contact_etablis"];
                this.columnnom_prenom_contact_etablis = base.Columns["nom_prenom_contact_etablis"];
            }
            
            private void InitClass() {
                this.columnid_contact_societe = new global::System.Data.DataColumn("id_contact_societe", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_contact_societe);
                this.columncod_siren = new global::System.Data.DataColumn("cod_siren", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncod_siren);
                this.columnid_contact_etablis = new global::System.Data.DataColumn("id_contact_etablis", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_contact_etablis);
                this.columnnom_prenom_contact_etablis = new global::System.Data.DataColumn("nom_prenom_contact_etablis", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnnom_prenom_contact_etablis);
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
            public int id_contact_societe {
                get {
                    try {
                        return ((int)(this[this.tablecomplement.id_contact_societeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_contact_societe\' in table \'complement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecomplement.id_contact_societeColumn] = value;
                }
            }
            
            public string cod_siren {
                get {
                    try {
                        return ((string)(this[this.tablecomplement.cod_sirenColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_siren\' in table \'complement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecomplement.cod_sirenColumn] = value;
                }
            }
            
            public int id_contact_etablis {
                get {
                    try {
                        return ((int)(this[this.tablecomplement.id_contact_etablisColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_contact_etablis\' in table \'complement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecomplement.id_contact_etablisColumn] = value;
                }
            }
            
            
            private complementDataTable tablecomplement;
            
            internal complementRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecomplement = ((complementDataTable)(this.Table));
            }
            
            public string nom_prenom_contact_etablis {
                get {
                    try {
                        return ((string)(this[this.tablecomplement.nom_prenom_contact_etablisColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'nom_prenom_contact_etablis\' in table \'complement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecomplement.nom_prenom_contact_etablisColumn] = value;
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
        public partial class crmd_etablissementDataTable : global::System.Data.TypedTableBase<crmd_etablissementRow> {
            
            private global::System.Data.DataColumn columnid_etablissement;
            
            private global::System.Data.DataColumn columnid_env;
            
            private global::System.Data.DataColumn columnid_societe;
            
            private global::System.Data.DataColumn columnannule;
            
            private global::System.Data.DataColumn columncod_etablis_erp;
            
            private global::System.Data.DataColumn columnlib_etablis;
            
            private global::System.Data.DataColumn columnid_type_etablis;
            
            private global::System.Data.DataColumn columnadresse_1;
            
            private global::System.Data.DataColumn columnadresse_2;
            
            private global::System.Data.DataColumn columnadresse_3;
            
            private global::System.Data.DataColumn columncode_postal;
            
            private global::System.Data.DataColumn columncode_departem_fr;
            
            private global::System.Data.DataColumn columncode_region_fr;
            
            private global::System.Data.DataColumn columnville;
            
            private global::System.Data.DataColumn columnetat_province;
            
            private global::System.Data.DataColumn columncod_pays;
            
            private global::System.Data.DataColumn columnteleph_princip;
            
            private global::System.Data.DataColumn columnteleph_second;
            
            private global::System.Data.DataColumn columnfax;
            
            private global::System.Data.DataColumn columnemail;
            
            private global::System.Data.DataColumn columnid_ambiance;
            
            private global::System.Data.DataColumn columnid_sect_geo;
            
            private global::System.Data.DataColumn columncod_fin_siret;
            
            private global::System.Data.DataColumn columneffectif;
            
            private global::System.Data.DataColumn columnid_mode_reglem;
            
            private global::System.Data.DataColumn columnid_echeance;
            
            private global::System.Data.DataColumn columnid_statut_geocod;
            
            private global::System.Data.DataColumn columnlongitude;
            
            private global::System.Data.DataColumn columnlatitude;
            
            private global::System.Data.DataColumn columncod_geo_area_1;
            
            private global::System.Data.DataColumn columnlib_geo_area_1;
            
            private global::System.Data.DataColumn columncod_geo_area_2;
            
            private global::System.Data.DataColumn columnlib_geo_area_2;
            
            private global::System.Data.DataColumn columncod_geo_area_3;
            
            private global::System.Data.DataColumn columnlib_geo_area_3;
            
            private global::System.Data.DataColumn columnid_user_creation;
            
            private global::System.Data.DataColumn columnid_user_modif;
            
            private global::System.Data.DataColumn columndate_creation;
            
            private global::System.Data.DataColumn columndate_modif;
            
            private global::System.Data.DataColumn columndate_consultation;
            
            private global::System.Data.DataColumn columnData;
            
            public event crmd_etablissementRowChangeEventHandler crmd_etablissementRowChanging;
            
            public event crmd_etablissementRowChangeEventHandler crmd_etablissementRowChanged;
            
            public crmd_etablissementDataTable() {
                this.TableName = "crmd_etablissement";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_etablissementColumn {
                get {
                    return this.columnid_etablissement;
                }
            }
            
            public global::System.Data.DataColumn id_envColumn {
                get {
                    return this.columnid_env;
                }
            }
            
            public global::System.Data.DataColumn id_societeColumn {
                get {
                    return this.columnid_societe;
                }
            }
            
            public global::System.Data.DataColumn annuleColumn {
                get {
                    return this.columnannule;
                }
            }
            
            public global::System.Data.DataColumn cod_etablis_erpColumn {
                get {
                    return this.columncod_etablis_erp;
                }
            }
            
            public global::System.Data.DataColumn lib_etablisColumn {
                get {
                    return this.columnlib_etablis;
                }
            }
            
            public global::System.Data.DataColumn id_type_etablisColumn {
                get {
                    return this.columnid_type_etablis;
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
            
            public global::System.Data.DataColumn id_ambianceColumn {
                get {
                    return this.columnid_ambiance;
                }
            }
            
            public global::System.Data.DataColumn id_sect_geoColumn {
                get {
                    return this.columnid_sect_geo;
                }
            }
            
            public global::System.Data.DataColumn cod_fin_siretColumn {
                get {
                    return this.columncod_fin_siret;
                }
            }
            
            public global::System.Data.DataColumn effectifColumn {
                get {
                    return this.columneffectif;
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
            
            public global::System.Data.DataColumn date_creationColumn {
                get {
                    return this.columndate_creation;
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
            
            public global::System.Data.DataColumn DataColumn {
                get {
                    return this.columnData;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmd_etablissementRow this[int index] {
                get {
                    return ((crmd_etablissementRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_etablissementRow(crmd_etablissementRow row) {
                this.Rows.Add(row);
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_etablissementDataTable cln = ((crmd_etablissementDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_etablissementDataTable();
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_etablissementRow : global::System.Data.DataRow {
            public bool Iscod_fin_siretNull() {
                return this.IsNull(this.tablecrmd_etablissement.cod_fin_siretColumn);
            }
            
            
            private crmd_etablissementDataTable tablecrmd_etablissement;
            
            internal crmd_etablissementRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_etablissement = ((crmd_etablissementDataTable)(this.Table));
            }
            
            public int id_etablissement {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_etablissement.id_etablissementColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_etablissement\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.id_etablissementColumn] = value;
                }
            }
            
            public byte id_env {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_etablissement.id_envColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_env\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.id_envColumn] = value;
                }
            }
            
            public int id_societe {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_etablissement.id_societeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_societe\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.id_societeColumn] = value;
                }
            }
            
            public bool annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_etablissement.annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annule\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.annuleColumn] = value;
                }
            }
            
            public string cod_etablis_erp {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.cod_etablis_erpColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_etablis_erp\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.cod_etablis_erpColumn] = value;
                }
            }
            
            public string lib_etablis {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.lib_etablisColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_etablis\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.lib_etablisColumn] = value;
                }
            }
            
            public byte id_type_etablis {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_etablissement.id_type_etablisColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_type_etablis\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.id_type_etablisColumn] = value;
                }
            }
            
            public string adresse_1 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.adresse_1Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'adresse_1\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.adresse_1Column] = value;
                }
            }
            
            public string adresse_2 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.adresse_2Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'adresse_2\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.adresse_2Column] = value;
                }
            }
            
            public string adresse_3 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.adresse_3Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'adresse_3\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.adresse_3Column] = value;
                }
            }
            
            public string code_postal {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.code_postalColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'code_postal\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.code_postalColumn] = value;
                }
            }
            
            public string code_departem_fr {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.code_departem_frColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'code_departem_fr\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.code_departem_frColumn] = value;
                }
            }
            
            public string code_region_fr {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.code_region_frColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'code_region_fr\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.code_region_frColumn] = value;
                }
            }
            
            public string ville {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.villeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ville\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.villeColumn] = value;
                }
            }
            
            public string etat_province {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.etat_provinceColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'etat_province\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.etat_provinceColumn] = value;
                }
            }
            
            public string cod_pays {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.cod_paysColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_pays\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.cod_paysColumn] = value;
                }
            }
            
            public string teleph_princip {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.teleph_principColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'teleph_princip\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.teleph_principColumn] = value;
                }
            }
            
            public string teleph_second {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.teleph_secondColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'teleph_second\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.teleph_secondColumn] = value;
                }
            }
            
            public string fax {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.faxColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'fax\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.faxColumn] = value;
                }
            }
            
            public string email {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.emailColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'email\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.emailColumn] = value;
                }
            }
            
            public byte id_ambiance {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_etablissement.id_ambianceColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_ambiance\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.id_ambianceColumn] = value;
                }
            }
            
            public int id_sect_geo {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_etablissement.id_sect_geoColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_sect_geo\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.id_sect_geoColumn] = value;
                }
            }
            
            public string cod_fin_siret {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.cod_fin_siretColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_fin_siret\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.cod_fin_siretColumn] = value;
                }
            }
            
            public int effectif {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_etablissement.effectifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'effectif\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.effectifColumn] = value;
                }
            }
            
            public int id_mode_reglem {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_etablissement.id_mode_reglemColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_mode_reglem\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.id_mode_reglemColumn] = value;
                }
            }
            
            public int id_echeance {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_etablissement.id_echeanceColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_echeance\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.id_echeanceColumn] = value;
                }
            }
            
            public byte id_statut_geocod {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_etablissement.id_statut_geocodColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_statut_geocod\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.id_statut_geocodColumn] = value;
                }
            }
            
            public int longitude {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_etablissement.longitudeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'longitude\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.longitudeColumn] = value;
                }
            }
            
            public int latitude {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_etablissement.latitudeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'latitude\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.latitudeColumn] = value;
                }
            }
            
            public string cod_geo_area_1 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.cod_geo_area_1Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_geo_area_1\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.cod_geo_area_1Column] = value;
                }
            }
            
            public string lib_geo_area_1 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.lib_geo_area_1Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_geo_area_1\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.lib_geo_area_1Column] = value;
                }
            }
            
            public string cod_geo_area_2 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.cod_geo_area_2Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_geo_area_2\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.cod_geo_area_2Column] = value;
                }
            }
            
            public string lib_geo_area_2 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.lib_geo_area_2Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_geo_area_2\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.lib_geo_area_2Column] = value;
                }
            }
            
            public string cod_geo_area_3 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.cod_geo_area_3Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cod_geo_area_3\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.cod_geo_area_3Column] = value;
                }
            }
            
            public string lib_geo_area_3 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.lib_geo_area_3Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'lib_geo_area_3\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.lib_geo_area_3Column] = value;
                }
            }
            
            public short id_user_creation {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_etablissement.id_user_creationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user_creation\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.id_user_creationColumn] = value;
                }
            }
            
            public short id_user_modif {
                get {
                    try {
                        return ((short)(this[this.tablecrmd_etablissement.id_user_modifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_user_modif\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.id_user_modifColumn] = value;
                }
            }
            
            public global::System.DateTime date_creation {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_etablissement.date_creationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_creation\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.date_creationColumn] = value;
                }
            }
            
            public global::System.DateTime date_modif {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_etablissement.date_modifColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_modif\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.date_modifColumn] = value;
                }
            }
            
            public global::System.DateTime date_consultation {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tablecrmd_etablissement.date_consultationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'date_consultation\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.date_consultationColumn] = value;
                }
            }
            
            public string Data {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_etablissement.DataColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Data\' in table \'crmd_etablissement\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_etablissement.DataColumn] = value;
                }
            }
            
            public bool IsemailNull() {
                return this.IsNull(this.tablecrmd_etablissement.emailColumn);
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_etablissementRowChangeEvent : global::System.EventArgs {
            
            private crmd_etablissementRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_etablissementRowChangeEvent(crmd_etablissementRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_etablissementRow Row {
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
