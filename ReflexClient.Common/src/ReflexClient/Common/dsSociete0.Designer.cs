namespace ReflexClient.Common {
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema")]
    [global::System.Xml.Serialization.XmlRootAttribute("dsSociete0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsSociete0 : global::System.Data.DataSet {
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        [global::System.Serializable()]
        [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")]
        public partial class crmd_societeDataTable : global::System.Data.TypedTableBase<crmd_societeRow> {
            
            private global::System.Data.DataColumn columnid_societe;
            
            private global::System.Data.DataColumn columnid_env;
            
            private global::System.Data.DataColumn columnannule;
            
            private global::System.Data.DataColumn columncod_societe_erp;
            
            private global::System.Data.DataColumn columnlib_societe;
            
            private global::System.Data.DataColumn columnsoundex;
            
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
            
            private global::System.Data.DataColumn columnsite_web;
            
            private global::System.Data.DataColumn columnid_groupe;
            
            private global::System.Data.DataColumn columnmemo_groupe;
            
            private global::System.Data.DataColumn columnid_type_relation;
            
            private global::System.Data.DataColumn columnid_forme_juridique;
            
            private global::System.Data.DataColumn columnid_ambiance;
            
            private global::System.Data.DataColumn columnid_potentiel;
            
            private global::System.Data.DataColumn columnid_dern_etat;
            
            private global::System.Data.DataColumn columnid_sect_geo;
            
            private global::System.Data.DataColumn columnid_categorie;
            
            private global::System.Data.DataColumn columnid_origine;
            
            private global::System.Data.DataColumn columnmem_origin_contact;
            
            private global::System.Data.DataColumn columnid_sect_activite;
            
            private global::System.Data.DataColumn columnid_sect_activite_2;
            
            private global::System.Data.DataColumn columnid_sect_activite_3;
            
            private global::System.Data.DataColumn columnmem_sect_activite;
            
            private global::System.Data.DataColumn columnid_naf;
            
            private global::System.Data.DataColumn columncod_siren;
            
            private global::System.Data.DataColumn columnid_suivi_affaire;
            
            private global::System.Data.DataColumn columnid_commercial;
            
            private global::System.Data.DataColumn columneffectif;
            
            private global::System.Data.DataColumn columndern_ca_connu;
            
            private global::System.Data.DataColumn columnannee_dern_ca;
            
            private global::System.Data.DataColumn columndern_res_net_connu;
            
            private global::System.Data.DataColumn columnannee_dern_res;
            
            private global::System.Data.DataColumn columnid_score;
            
            private global::System.Data.DataColumn columnannee_score;
            
            private global::System.Data.DataColumn columnmemo_financier;
            
            private global::System.Data.DataColumn columndate_creation;
            
            private global::System.Data.DataColumn columncod_fin_siret;
            
            private global::System.Data.DataColumn columnid_commercial_2;
            
            private global::System.Data.DataColumn columnid_commercial_3;
            
            private global::System.Data.DataColumn columnmontant_plafond;
            
            private global::System.Data.DataColumn columnmontant_encours;
            
            private global::System.Data.DataColumn columnid_mode_reglem;
            
            private global::System.Data.DataColumn columnid_echeance;
            
            private global::System.Data.DataColumn columnid_validite;
            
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
            
            private global::System.Data.DataColumn columndate_modif;
            
            private global::System.Data.DataColumn columndate_consultation;
            
            private global::System.Data.DataColumn columnfavori;
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal  void InitVars() {
                this.columnid_societe = base.Columns[k.dai("", 59624)];
                this.columnid_env = base.Columns[k.dai("", 59796)];
                this.columnannule = base.Columns[k.dai("", 62380)];
                this.columncod_societe_erp = base.Columns[k.dai("", 59636)];
                this.columnlib_societe = base.Columns[k.dai("", 63589)];
                this.columnsoundex = base.Columns[k.dai("", 58219)];
                this.columnadresse_1 = base.Columns[k.dai("", 60116)];
                this.columnadresse_2 = base.Columns[k.dai("", 60147)];
                this.columnadresse_3 = base.Columns[k.dai("", 58269)];
                this.columncode_postal = base.Columns[k.dai("", 59696)];
                this.columncode_departem_fr = base.Columns[k.dai("", 63282)];
                this.columncode_region_fr = base.Columns[k.dai("", 57587)];
                this.columnville = base.Columns[k.dai("", 57781)];
                this.columnetat_province = base.Columns[k.dai("", 61172)];
                this.columncod_pays = base.Columns[k.dai("", 62354)];
                this.columnteleph_princip = base.Columns[k.dai("", 61401)];
                this.columnteleph_second = base.Columns[k.dai("", 62786)];
                this.columnfax = base.Columns[k.dai("", 61926)];
                this.columnemail = base.Columns[k.dai("", 60989)];
                this.columnsite_web = base.Columns[k.dai("", 60459)];
                this.columnid_groupe = base.Columns[k.dai("", 62754)];
                this.columnmemo_groupe = base.Columns[k.dai("", 57357)];
                this.columnid_type_relation = base.Columns[k.dai("", 62865)];
                this.columnid_forme_juridique = base.Columns[k.dai("", 60129)];
                this.columnid_ambiance = base.Columns[k.dai("", 63466)];
                this.columnid_potentiel = base.Columns[k.dai("", 62271)];
                this.columnid_dern_etat = base.Columns[k.dai("", 63389)];
                this.columnid_sect_geo = base.Columns[k.dai("", 58419)];
                this.columnid_categorie = base.Columns[k.dai("", 57889)];
                this.columnid_origine = base.Columns[k.dai("", 61450)];
                this.columnmem_origin_contact = base.Columns[k.dai("", 57808)];
                this.columnid_sect_activite = base.Columns[k.dai("", 59859)];
                this.columnid_sect_activite_2 = base.Columns[k.dai("", 62677)];
                this.columnid_sect_activite_3 = base.Columns[k.dai("", 62659)];
                this.columnmem_sect_activite = base.Columns[k.dai("", 63433)];
                this.columnid_naf = base.Columns[k.dai("", 59324)];
                this.columncod_siren = base.Columns[k.dai("", 62589)];
                this.columnid_suivi_affaire = base.Columns[k.dai("", 57469)];
                this.columnid_commercial = base.Columns[k.dai("", 59858)];
                this.columneffectif = base.Columns[k.dai("", 63485)];
                this.columndern_ca_connu = base.Columns[k.dai("", 58780)];
                this.columnannee_dern_ca = base.Columns[k.dai("", 63489)];
                this.columndern_res_net_connu = base.Columns[k.dai("", 62997)];
                this.columnannee_dern_res = base.Columns[k.dai("", 62500)];
                this.columnid_score = base.Columns[k.dai("", 63443)];
                this.columnannee_score = base.Columns[k.dai("", 59507)];
                this.columnmemo_financier = base.Columns[k.dai("", 59428)];
                this.columndate_creation = base.Columns[k.dai("", 63389)];
                this.columncod_fin_siret = base.Columns[k.dai("", 63694)];
                this.columnid_commercial_2 = base.Columns[k.dai("", 63424)];
                this.columnid_commercial_3 = base.Columns[k.dai("", 61605)];
                this.columnmontant_plafond = base.Columns[k.dai("", 61286)];
                this.columnmontant_encours = base.Columns[k.dai("", 61945)];
                this.columnid_mode_reglem = base.Columns[k.dai("", 59940)];
                this.columnid_echeance = base.Columns[k.dai("", 59851)];
                this.columnid_validite = base.Columns[k.dai("", 62952)];
                this.columnid_statut_geocod = base.Columns[k.dai("", 61716)];
                this.columnlongitude = base.Columns[k.dai("", 58329)];
                this.columnlatitude = base.Columns[k.dai("", 60137)];
                this.columncod_geo_area_1 = base.Columns[k.dai("", 61445)];
                this.columnlib_geo_area_1 = base.Columns[k.dai("", 63416)];
                this.columncod_geo_area_2 = base.Columns[k.dai("", 59526)];
                this.columnlib_geo_area_2 = base.Columns[k.dai("", 61075)];
                this.columncod_geo_area_3 = base.Columns[k.dai("", 61146)];
                this.columnlib_geo_area_3 = base.Columns[k.dai("", 61079)];
                this.columnid_user_creation = base.Columns[k.dai("", 61769)];
                this.columnid_user_modif = base.Columns[k.dai("", 63235)];
                this.columndate_modif = base.Columns[k.dai("", 63234)];
                this.columndate_consultation = base.Columns[k.dai("", 58995)];
                this.columnfavori = base.Columns[k.dai("", 62831)];
            }
        }
    }
}
#pragma warning restore 1591
