namespace ReflexClient.Common {
    
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema")]
    [global::System.Xml.Serialization.XmlRootAttribute("dsEtablissement0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsEtablissement0 : global::System.Data.DataSet {
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        [global::System.Serializable()]
        [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")]
        public partial class crmd_etablissementDataTable : global::System.Data.TypedTableBase<crmd_etablissementRow> {
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal void InitVars() {
                this.columnid_etablissement = base.Columns["id_etablissement"];
                this.columnid_env = base.Columns["id_env"];
                this.columnid_societe = base.Columns["id_societe"];
                this.columnannule = base.Columns["annule"];
                this.columncod_etablis_erp = base.Columns["cod_etablis_erp"];
                this.columnlib_etablis = base.Columns["lib_etablis"];
                this.columnid_type_etablis = base.Columns["id_type_etablis"];
                this.columnadresse_1 = base.Columns["adresse_1"];
                this.columnadresse_2 = base.Columns["adresse_2"];
                this.columnadresse_3 = base.Columns["adresse_3"];
                this.columncode_postal = base.Columns["code_postal"];
                this.columncode_departem_fr = base.Columns["code_departem_fr"];
                this.columncode_region_fr = base.Columns["code_region_fr"];
                this.columnville = base.Columns["ville"];
                this.columnetat_province = base.Columns["etat_province"];
                this.columncod_pays = base.Columns["cod_pays"];
                this.columnteleph_princip = base.Columns["teleph_princip"];
                this.columnteleph_second = base.Columns["teleph_second"];
                this.columnfax = base.Columns["fax"];
                this.columnemail = base.Columns["email"];
                this.columnid_ambiance = base.Columns["id_ambiance"];
                this.columnid_sect_geo = base.Columns["id_sect_geo"];
                this.columncod_fin_siret = base.Columns["cod_fin_siret"];
                this.columneffectif = base.Columns["effectif"];
                this.columnid_mode_reglem = base.Columns["id_mode_reglem"];
                this.columnid_echeance = base.Columns["id_echeance"];
                this.columnid_statut_geocod = base.Columns["id_statut_geocod"];
                this.columnlongitude = base.Columns["longitude"];
                this.columnlatitude = base.Columns["latitude"];
                this.columncod_geo_area_1 = base.Columns["cod_geo_area_1"];
                this.columnlib_geo_area_1 = base.Columns["lib_geo_area_1"];
                this.columncod_geo_area_2 = base.Columns["cod_geo_area_2"];
                this.columnlib_geo_area_2 = base.Columns["lib_geo_area_2"];
                this.columncod_geo_area_3 = base.Columns["cod_geo_area_3"];
                this.columnlib_geo_area_3 = base.Columns["lib_geo_area_3"];
                this.columnid_user_creation = base.Columns["id_user_creation"];
                this.columnid_user_modif = base.Columns["id_user_modif"];
                this.columndate_creation = base.Columns["date_creation"];
                this.columndate_modif = base.Columns["date_modif"];
                this.columndate_consultation = base.Columns["date_consultation"];
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            private void InitClass() {
                this.columnid_etablissement = new global::System.Data.DataColumn("id_etablissement", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_etablissement);
                this.columnid_env = new global::System.Data.DataColumn("id_env", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
                this.columnid_societe = new global::System.Data.DataColumn("id_societe", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_societe);
                this.columnannule = new global::System.Data.DataColumn("annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannule);
                this.columncod_etablis_erp = new global::System.Data.DataColumn("cod_etablis_erp", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncod_etablis_erp);
                this.columnlib_etablis = new global::System.Data.DataColumn("lib_etablis", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_etablis);
                this.columnid_type_etablis = new global::System.Data.DataColumn("id_type_etablis", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_type_etablis);
                this.columnadresse_1 = new global::System.Data.DataColumn("adresse_1", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnadresse_1);
                this.columnadresse_2 = new global::System.Data.DataColumn("adresse_2", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnadresse_2);
                this.columnadresse_3 = new global::System.Data.DataColumn("adresse_3", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnadresse_3);
                this.columncode_postal = new global::System.Data.DataColumn("code_postal", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncode_postal);
                this.columncode_departem_fr = new global::System.Data.DataColumn("code_departem_fr", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncode_departem_fr);
                this.columncode_region_fr = new global::System.Data.DataColumn("code_region_fr", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncode_region_fr);
                this.columnville = new global::System.Data.DataColumn("ville", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnville);
                this.columnetat_province = new global::System.Data.DataColumn("etat_province", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnetat_province);
                this.columncod_pays = new global::System.Data.DataColumn("cod_pays", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncod_pays);
                this.columnteleph_princip = new global::System.Data.DataColumn("teleph_princip", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnteleph_princip);
                this.columnteleph_second = new global::System.Data.DataColumn("teleph_second", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnteleph_second);
                this.columnfax = new global::System.Data.DataColumn("fax", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnfax);
                this.columnemail = new global::System.Data.DataColumn("email", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnemail);
                this.columnid_ambiance = new global::System.Data.DataColumn("id_ambiance", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_ambiance);
                this.columnid_sect_geo = new global::System.Data.DataColumn("id_sect_geo", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_sect_geo);
                this.columncod_fin_siret = new global::System.Data.DataColumn("cod_fin_siret", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncod_fin_siret);
                this.columneffectif = new global::System.Data.DataColumn("effectif", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columneffectif);
                this.columnid_mode_reglem = new global::System.Data.DataColumn("id_mode_reglem", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_mode_reglem);
                this.columnid_echeance = new global::System.Data.DataColumn("id_echeance", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_echeance);
                this.columnid_statut_geocod = new global::System.Data.DataColumn("id_statut_geocod", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_statut_geocod);
                this.columnlongitude = new global::System.Data.DataColumn("longitude", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlongitude);
                this.columnlatitude = new global::System.Data.DataColumn("latitude", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlatitude);
                this.columncod_geo_area_1 = new global::System.Data.DataColumn("cod_geo_area_1", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncod_geo_area_1);
                this.columnlib_geo_area_1 = new global::System.Data.DataColumn("lib_geo_area_1", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_geo_area_1);
                this.columncod_geo_area_2 = new global::System.Data.DataColumn("cod_geo_area_2", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncod_geo_area_2);
                this.columnlib_geo_area_2 = new global::System.Data.DataColumn("lib_geo_area_2", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_geo_area_2);
                this.columncod_geo_area_3 = new global::System.Data.DataColumn("cod_geo_area_3", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncod_geo_area_3);
                this.columnlib_geo_area_3 = new global::System.Data.DataColumn("lib_geo_area_3", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_geo_area_3);
                this.columnid_user_creation = new global::System.Data.DataColumn("id_user_creation", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_creation);
                this.columnid_user_modif = new global::System.Data.DataColumn("id_user_modif", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_user_modif);
                this.columndate_creation = new global::System.Data.DataColumn("date_creation", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_creation);
                this.columndate_modif = new global::System.Data.DataColumn("date_modif", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_modif);
                this.columndate_consultation = new global::System.Data.DataColumn("date_consultation", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_consultation);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("crmd_etablissementKey1", new global::System.Data.DataColumn[] {
                                this.columnid_etablissement}, true));
                this.columnid_etablissement.AllowDBNull = false;
                this.columnid_etablissement.Unique = true;
                this.columnid_env.AllowDBNull = false;
                this.columnid_societe.AllowDBNull = false;
                this.columnannule.AllowDBNull = false;
                this.columncod_etablis_erp.MaxLength = 3;
                this.columnlib_etablis.AllowDBNull = false;
                this.columnlib_etablis.MaxLength = 100;
                this.columnid_type_etablis.AllowDBNull = false;
                this.columnadresse_1.DefaultValue = "";
                this.columnadresse_1.MaxLength = 50;
                this.columnadresse_2.DefaultValue = "";
                this.columnadresse_2.MaxLength = 50;
                this.columnadresse_3.DefaultValue = "";
                this.columnadresse_3.MaxLength = 50;
                this.columncode_postal.DefaultValue = "";
                this.columncode_postal.MaxLength = 20;
                this.columncode_departem_fr.DefaultValue = "";
                this.columncode_departem_fr.MaxLength = 10;
                this.columncode_region_fr.DefaultValue = "";
                this.columncode_region_fr.MaxLength = 10;
                this.columnville.DefaultValue = "";
                this.columnville.MaxLength = 50;
                this.columnetat_province.DefaultValue = "";
                this.columnetat_province.MaxLength = 50;
                this.columncod_pays.AllowDBNull = false;
                this.columncod_pays.DefaultValue = "";
                this.columncod_pays.MaxLength = 3;
                this.columnteleph_princip.MaxLength = 25;
                this.columnteleph_second.MaxLength = 25;
                this.columnfax.MaxLength = 25;
                this.columnemail.MaxLength = 100;
                this.columnid_ambiance.AllowDBNull = false;
                this.columnid_sect_geo.AllowDBNull = false;
                this.columncod_fin_siret.MaxLength = 5;
                this.columnid_mode_reglem.AllowDBNull = false;
                this.columnid_echeance.AllowDBNull = false;
                this.columnid_statut_geocod.AllowDBNull = false;
                this.columnlongitude.AllowDBNull = false;
                this.columnlatitude.AllowDBNull = false;
                this.columncod_geo_area_1.AllowDBNull = false;
                this.columncod_geo_area_1.MaxLength = 100;
                this.columnlib_geo_area_1.AllowDBNull = false;
                this.columnlib_geo_area_1.MaxLength = 100;
                this.columncod_geo_area_2.AllowDBNull = false;
                this.columncod_geo_area_2.MaxLength = 100;
                this.columnlib_geo_area_2.AllowDBNull = false;
                this.columnlib_geo_area_2.MaxLength = 100;
                this.columncod_geo_area_3.AllowDBNull = false;
                this.columncod_geo_area_3.MaxLength = 100;
                this.columnlib_geo_area_3.AllowDBNull = false;
                this.columnlib_geo_area_3.MaxLength = 100;
                this.columnid_user_creation.AllowDBNull = false;
                this.columnid_user_modif.AllowDBNull = false;
                this.columndate_creation.AllowDBNull = false;
                this.columndate_modif.AllowDBNull = false;
                this.columndate_consultation.AllowDBNull = false;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public crmd_etablissementRow Newcrmd_etablissementRow() {
                return ((crmd_etablissementRow)(this.NewRow()));
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_etablissementRow(builder);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(crmd_etablissementRow);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.crmd_etablissementRowChanged != null)) {
                    this.crmd_etablissementRowChanged(this, new crmd_etablissementRowChangeEvent(((crmd_etablissementRow)(e.Row)), e.Action));
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.crmd_etablissementRowChanging != null)) {
                    this.crmd_etablissementRowChanging(this, new crmd_etablissementRowChangeEvent(((crmd_etablissementRow)(e.Row)), e.Action));
                }
            }
        }
    }
}

#pragma warning restore 1591
