#pragma warning disable 1591

namespace ReflexClient.Common {
    
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    public partial class dsSociete0 : global::System.Data.DataSet {
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_societeDataTable : global::System.Data.TypedTableBase<crmd_societeRow> {
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            private void InitClass() {
                this.columnid_societe = new global::System.Data.DataColumn("id_societe", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_societe);
                this.columnid_env = new global::System.Data.DataColumn("id_env", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_env);
                this.columnannule = new global::System.Data.DataColumn("annule", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannule);
                this.columncod_societe_erp = new global::System.Data.DataColumn("cod_societe_erp", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncod_societe_erp);
                this.columnlib_societe = new global::System.Data.DataColumn("lib_societe", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnlib_societe);
                this.columnsoundex = new global::System.Data.DataColumn("soundex", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsoundex);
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
                this.columnsite_web = new global::System.Data.DataColumn("site_web", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnsite_web);
                this.columnid_groupe = new global::System.Data.DataColumn("id_groupe", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_groupe);
                this.columnmemo_groupe = new global::System.Data.DataColumn("memo_groupe", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmemo_groupe);
                this.columnid_type_relation = new global::System.Data.DataColumn("id_type_relation", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_type_relation);
                this.columnid_forme_juridique = new global::System.Data.DataColumn("id_forme_juridique", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_forme_juridique);
                this.columnid_ambiance = new global::System.Data.DataColumn("id_ambiance", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_ambiance);
                this.columnid_potentiel = new global::System.Data.DataColumn("id_potentiel", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_potentiel);
                this.columnid_dern_etat = new global::System.Data.DataColumn("id_dern_etat", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_dern_etat);
                this.columnid_sect_geo = new global::System.Data.DataColumn("id_sect_geo", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_sect_geo);
                this.columnid_categorie = new global::System.Data.DataColumn("id_categorie", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_categorie);
                this.columnid_origine = new global::System.Data.DataColumn("id_origine", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_origine);
                this.columnmem_origin_contact = new global::System.Data.DataColumn("mem_origin_contact", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmem_origin_contact);
                this.columnid_sect_activite = new global::System.Data.DataColumn("id_sect_activite", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_sect_activite);
                this.columnid_sect_activite_2 = new global::System.Data.DataColumn("id_sect_activite_2", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_sect_activite_2);
                this.columnid_sect_activite_3 = new global::System.Data.DataColumn("id_sect_activite_3", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_sect_activite_3);
                this.columnmem_sect_activite = new global::System.Data.DataColumn("mem_sect_activite", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmem_sect_activite);
                this.columnid_naf = new global::System.Data.DataColumn("id_naf", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_naf);
                this.columncod_siren = new global::System.Data.DataColumn("cod_siren", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncod_siren);
                this.columnid_suivi_affaire = new global::System.Data.DataColumn("id_suivi_affaire", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_suivi_affaire);
                this.columnid_commercial = new global::System.Data.DataColumn("id_commercial", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_commercial);
                this.columneffectif = new global::System.Data.DataColumn("effectif", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columneffectif);
                this.columndern_ca_connu = new global::System.Data.DataColumn("dern_ca_connu", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndern_ca_connu);
                this.columnannee_dern_ca = new global::System.Data.DataColumn("annee_dern_ca", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannee_dern_ca);
                this.columndern_res_net_connu = new global::System.Data.DataColumn("dern_res_net_connu", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndern_res_net_connu);
                this.columnannee_dern_res = new global::System.Data.DataColumn("annee_dern_res", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannee_dern_res);
                this.columnid_score = new global::System.Data.DataColumn("id_score", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_score);
                this.columnannee_score = new global::System.Data.DataColumn("annee_score", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnannee_score);
                this.columnmemo_financier = new global::System.Data.DataColumn("memo_financier", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmemo_financier);
                this.columndate_creation = new global::System.Data.DataColumn("date_creation", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_creation);
                this.columncod_fin_siret = new global::System.Data.DataColumn("cod_fin_siret", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncod_fin_siret);
                this.columnid_commercial_2 = new global::System.Data.DataColumn("id_commercial_2", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_commercial_2);
                this.columnid_commercial_3 = new global::System.Data.DataColumn("id_commercial_3", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_commercial_3);
                this.columnmontant_plafond = new global::System.Data.DataColumn("montant_plafond", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmontant_plafond);
                this.columnmontant_encours = new global::System.Data.DataColumn("montant_encours", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnmontant_encours);
                this.columnid_mode_reglem = new global::System.Data.DataColumn("id_mode_reglem", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_mode_reglem);
                this.columnid_echeance = new global::System.Data.DataColumn("id_echeance", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_echeance);
                this.columnid_validite = new global::System.Data.DataColumn("id_validite", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_validite);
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
                this.columndate_modif = new global::System.Data.DataColumn("date_modif", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_modif);
                this.columndate_consultation = new global::System.Data.DataColumn("date_consultation", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columndate_consultation);
                this.columnfavori = new global::System.Data.DataColumn("favori", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnfavori);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnid_societe}, true));
                this.columnid_societe.AllowDBNull = false;
                this.columnid_societe.Unique = true;
                this.columnid_env.AllowDBNull = false;
                this.columnannule.AllowDBNull = false;
                this.columncod_societe_erp.MaxLength = 50;
                this.columnlib_societe.AllowDBNull = false;
                this.columnlib_societe.MaxLength = 100;
                this.columnsoundex.MaxLength = 100;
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
                this.columnteleph_princip.DefaultValue = "";
                this.columnteleph_princip.MaxLength = 25;
                this.columnteleph_second.DefaultValue = "";
                this.columnteleph_second.MaxLength = 25;
                this.columnfax.DefaultValue = "";
                this.columnfax.MaxLength = 25;
                this.columnemail.DefaultValue = "";
                this.columnemail.MaxLength = 100;
                this.columnsite_web.DefaultValue = "";
                this.columnsite_web.MaxLength = 100;
                this.columnid_groupe.AllowDBNull = false;
                this.columnmemo_groupe.MaxLength = 200;
                this.columnid_type_relation.AllowDBNull = false;
                this.columnid_forme_juridique.AllowDBNull = false;
                this.columnid_ambiance.AllowDBNull = false;
                this.columnid_potentiel.AllowDBNull = false;
                this.columnid_dern_etat.AllowDBNull = false;
                this.columnid_sect_geo.AllowDBNull = false;
                this.columnid_categorie.AllowDBNull = false;
                this.columnid_origine.AllowDBNull = false;
                this.columnmem_origin_contact.MaxLength = 200;
                this.columnid_sect_activite.AllowDBNull = false;
                this.columnid_sect_activite_2.AllowDBNull = false;
                this.columnid_sect_activite_3.AllowDBNull = false;
                this.columnmem_sect_activite.MaxLength = 200;
                this.columnid_naf.AllowDBNull = false;
                this.columncod_siren.MaxLength = 9;
                this.columnid_suivi_affaire.AllowDBNull = false;
                this.columnid_commercial.AllowDBNull = false;
                this.columnid_score.AllowDBNull = false;
                this.columnmemo_financier.MaxLength = 200;
                this.columndate_creation.AllowDBNull = false;
                this.columncod_fin_siret.MaxLength = 5;
                this.columnid_commercial_2.AllowDBNull = false;
                this.columnid_commercial_3.AllowDBNull = false;
                this.columnmontant_plafond.AllowDBNull = false;
                this.columnmontant_encours.AllowDBNull = false;
                this.columnid_mode_reglem.AllowDBNull = false;
                this.columnid_echeance.AllowDBNull = false;
                this.columnid_validite.AllowDBNull = false;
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
                this.columndate_modif.AllowDBNull = false;
                this.columndate_consultation.AllowDBNull = false;
                this.columnfavori.AllowDBNull = false;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public crmd_societeRow Newcrmd_societeRow() {
                return ((crmd_societeRow)(this.NewRow()));
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_societeRow(builder);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(crmd_societeRow);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.crmd_societeRowChanged != null)) {
                    this.crmd_societeRowChanged(this, new crmd_societeRowChangeEvent(((crmd_societeRow)(e.Row)), e.Action));
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.crmd_societeRowChanging != null)) {
                    this.crmd_societeRowChanging(this, new crmd_societeRowChangeEvent(((crmd_societeRow)(e.Row)), e.Action));
                }
            }
        }
    }
}

#pragma warning restore 1591
