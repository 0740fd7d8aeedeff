namespace ReflexClient.Common {
    
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema")]
    [global::System.Xml.Serialization.XmlRootAttribute("dsMetaData0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsMetaData0 : global::System.Data.DataSet {
        
    /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        [global::System.Serializable()]
        [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")]
        public partial class crmd_meta_dataDataTable : global::System.Data.TypedTableBase<crmd_meta_dataRow> {
            
            private global::System.Data.DataColumn columnid_meta_data;
            
            private global::System.Data.DataColumn columnid_table;
            
            private global::System.Data.DataColumn columnid_cle_table;
            
            private global::System.Data.DataColumn columnnum_bloc_centaine;
            
            private global::System.Data.DataColumn columnannule;
            
            private global::System.Data.DataColumn columnval_champ_1;
            
            private global::System.Data.DataColumn columnval_champ_2;
            
            private global::System.Data.DataColumn columnval_champ_3;
            
            private global::System.Data.DataColumn columnval_champ_4;
            
            private global::System.Data.DataColumn columnval_champ_5;
            
            private global::System.Data.DataColumn columnval_champ_6;
            
            private global::System.Data.DataColumn columnval_champ_7;
            
            private global::System.Data.DataColumn columnval_champ_8;
            
            private global::System.Data.DataColumn columnval_champ_9;
            
            private global::System.Data.DataColumn columnval_champ_10;
            
            private global::System.Data.DataColumn columnval_champ_11;
            
            private global::System.Data.DataColumn columnval_champ_12;
            
            private global::System.Data.DataColumn columnval_champ_13;
            
            private global::System.Data.DataColumn columnval_champ_14;

            private global::System.Data.DataColumn columnval_champ_15;

            private global::System.Data.DataColumn columnval_champ_16;

            private global::System.Data.DataColumn columnval_champ_17;

            private global::System.Data.DataColumn columnval_champ_18;

            private global::System.Data.DataColumn columnval_champ_19;

            private global::System.Data.DataColumn columnval_champ_20;

            private global::System.Data.DataColumn columnval_champ_21;

            private global::System.Data.DataColumn columnval_champ_22;

            private global::System.Data.DataColumn columnval_champ_23;

            private global::System.Data.DataColumn columnval_champ_24;

            private global::System.Data.DataColumn columnval_champ_25;

            private global::System.Data.DataColumn columnval_champ_26;

            private global::System.Data.DataColumn columnval_champ_27;

            private global::System.Data.DataColumn columnval_champ_28;

            private global::System.Data.DataColumn columnval_champ_29;

            private global::System.Data.DataColumn columnval_champ_30;

            private global::System.Data.DataColumn columnval_champ_31;

            private global::System.Data.DataColumn columnval_champ_32;

            private global::System.Data.DataColumn columnval_champ_33;

            private global::System.Data.DataColumn columnval_champ_34;

            private global::System.Data.DataColumn columnval_champ_35;

            private global::System.Data.DataColumn columnval_champ_36;

            private global::System.Data.DataColumn columnval_champ_37;

            private global::System.Data.DataColumn columnval_champ_38;

            private global::System.Data.DataColumn columnval_champ_39;

            private global::System.Data.DataColumn columnval_champ_40;

            private global::System.Data.DataColumn columnval_champ_41;

            private global::System.Data.DataColumn columnval_champ_42;

            private global::System.Data.DataColumn columnval_champ_43;

            private global::System.Data.DataColumn columnval_champ_44;

            private global::System.Data.DataColumn columnval_champ_45;

            private global::System.Data.DataColumn columnval_champ_46;

            private global::System.Data.DataColumn columnval_champ_47;

            private global::System.Data.DataColumn columnval_champ_48;

            private global::System.Data.DataColumn columnval_champ_49;

            private global::System.Data.DataColumn columnval_champ_50;

            private global::System.Data.DataColumn columnval_champ_51;

            private global::System.Data.DataColumn columnval_champ_52;

            private global::System.Data.DataColumn columnval_champ_53;

            private global::System.Data.DataColumn columnval_champ_54;

            private global::System.Data.DataColumn columnval_champ_55;

            private global::System.Data.DataColumn columnval_champ_56;

            private global::System.Data.DataColumn columnval_champ_57;

            private global::System.Data.DataColumn columnval_champ_58;

            private global::System.Data.DataColumn columnval_champ_59;

            private global::System.Data.DataColumn columnval_champ_60;

            private global::System.Data.DataColumn columnval_champ_61;

            private global::System.Data.DataColumn columnval_champ_62;

            private global::System.Data.DataColumn columnval_champ_63;

            private global::System.Data.DataColumn columnval_champ_64;

            private global::System.Data.DataColumn columnval_champ_65;

            private global::System.Data.DataColumn columnval_champ_66;

            private global::System.Data.DataColumn columnval_champ_67;

            private global::System.Data.DataColumn columnval_champ_68;

            private global::System.Data.DataColumn columnval_champ_69;

            private global::System.Data.DataColumn columnval_champ_70;

            private global::System.Data.DataColumn columnval_champ_71;

            private global::System.Data.DataColumn columnval_champ_72;

            private global::System.Data.DataColumn columnval_champ_73;

            private global::System.Data.DataColumn columnval_champ_74;

            private global::System.Data.DataColumn columnval_champ_75;

            private global::System.Data.DataColumn columnval_champ_76;

            private global::System.Data.DataColumn columnval_champ_77;

            private global::System.Data.DataColumn columnval_champ_78;

            private global::System.Data.DataColumn columnval_champ_79;

            private global::System.Data.DataColumn columnval_champ_80;

            private global::System.Data.DataColumn columnval_champ_81;

            private global::System.Data.DataColumn columnval_champ_82;

            private global::System.Data.DataColumn columnval_champ_83;

            private global::System.Data.DataColumn columnval_champ_84;

            private global::System.Data.DataColumn columnval_champ_85;

            private global::System.Data.DataColumn columnval_champ_86;

            private global::System.Data.DataColumn columnval_champ_87;

            private global::System.Data.DataColumn columnval_champ_88;

            private global::System.Data.DataColumn columnval_champ_89;

            private global::System.Data.DataColumn columnval_champ_90;

            private global::System.Data.DataColumn columnval_champ_91;

            private global::System.Data.DataColumn columnval_champ_92;

            private global::System.Data.DataColumn columnval_champ_93;

            private global::System.Data.DataColumn columnval_champ_94;

            private global::System.Data.DataColumn columnval_champ_95;

            private global::System.Data.DataColumn columnval_champ_96;

            private global::System.Data.DataColumn columnval_champ_97;

            private global::System.Data.DataColumn columnval_champ_98;

            private global::System.Data.DataColumn columnval_champ_99;

            private global::System.Data.DataColumn columnval_champ_100;
    
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal void InitVars() {
                this.columnid_meta_data = base.Columns[k.dai("", 59602)];
                this.columnid_table = base.Columns[k.dai("", 63468)];
                this.columnid_cle_table = base.Columns[k.dai("", 58696)];
                this.columnnum_bloc_centaine = base.Columns[k.dai("", 62444)];
                this.columnannule = base.Columns[k.dai("", 63337)];
                this.columnval_champ_1 = base.Columns[k.dai("", 60243)];
                this.columnval_champ_2 = base.Columns[k.dai("", 63429)];
                this.columnval_champ_3 = base.Columns[k.dai("", 63052)];
                this.columnval_champ_4 = base.Columns[k.dai("", 57452)];
                this.columnval_champ_5 = base.Columns[k.dai("", 59775)];
                this.columnval_champ_6 = base.Columns[k.dai("", 63613)];
                this.columnval_champ_7 = base.Columns[k.dai("", 57762)];
                this.columnval_champ_8 = base.Columns[k.dai("", 62931)];
                this.columnval_champ_9 = base.Columns[k.dai("", 57989)];
                this.columnval_champ_10 = base.Columns[k.dai("", 58220)];
                this.columnval_champ_11 = base.Columns[k.dai("", 62149)];
                this.columnval_champ_12 = base.Columns[k.dai("", 57964)];
                this.columnval_champ_13 = base.Columns[k.dai("", 60108)];
                this.columnval_champ_14 = base.Columns[k.dai("", 57849)];
                this.columnval_champ_15 = base.Columns[k.dai("", 59921)];
                this.columnval_champ_16 = base.Columns[k.dai("", 62125)];
                this.columnval_champ_17 = base.Columns[k.dai("", 59514)];
                this.columnval_champ_18 = base.Columns[k.dai("", 58121)];
                this.columnval_champ_19 = base.Columns[k.dai("", 61106)];
                this.columnval_champ_20 = base.Columns[k.dai("", 63211)];
                this.columnval_champ_21 = base.Columns[k.dai("", 58114)];
                this.columnval_champ_22 = base.Columns[k.dai("", 58356)];
                this.columnval_champ_23 = base.Columns[k.dai("", 58057)];
                this.columnval_champ_24 = base.Columns[k.dai("", 60762)];
                this.columnval_champ_25 = base.Columns[k.dai("", 59022)];
                this.columnval_champ_26 = base.Columns[k.dai("", 58464)];
                this.columnval_champ_27 = base.Columns[k.dai("", 62774)];
                this.columnval_champ_28 = base.Columns[k.dai("", 58904)];
                this.columnval_champ_29 = base.Columns[k.dai("", 62210)];
                this.columnval_champ_30 = base.Columns[k.dai("", 61463)];
                this.columnval_champ_31 = base.Columns[k.dai("", 60418)];
                this.columnval_champ_32 = base.Columns[k.dai("", 57957)];
                this.columnval_champ_33 = base.Columns[k.dai("", 60554)];
                this.columnval_champ_34 = base.Columns[k.dai("", 62188)];
                this.columnval_champ_35 = base.Columns[k.dai("", 59451)];
                this.columnval_champ_36 = base.Columns[k.dai("", 59966)];
                this.columnval_champ_37 = base.Columns[k.dai("", 58306)];
                this.columnval_champ_38 = base.Columns[k.dai("", 62909)];
                this.columnval_champ_39 = base.Columns[k.dai("", 62162)];
                this.columnval_champ_40 = base.Columns[k.dai("", 59176)];
                this.columnval_champ_41 = base.Columns[k.dai("", 57561)];
                this.columnval_champ_42 = base.Columns[k.dai("", 63221)];
                this.columnval_champ_43 = base.Columns[k.dai("", 58415)];
                this.columnval_champ_44 = base.Columns[k.dai("", 61050)];
                this.columnval_champ_45 = base.Columns[k.dai("", 58422)];
                this.columnval_champ_46 = base.Columns[k.dai("", 59985)];
                this.columnval_champ_47 = base.Columns[k.dai("", 61808)];
                this.columnval_champ_48 = base.Columns[k.dai("", 61173)];
                this.columnval_champ_49 = base.Columns[k.dai("", 59831)];
                this.columnval_champ_50 = base.Columns[k.dai("", 57788)];
                this.columnval_champ_51 = base.Columns[k.dai("", 58689)];
                this.columnval_champ_52 = base.Columns[k.dai("", 62702)];
                this.columnval_champ_53 = base.Columns[k.dai("", 61794)];
                this.columnval_champ_54 = base.Columns[k.dai("", 60251)];
                this.columnval_champ_55 = base.Columns[k.dai("", 59085)];
                this.columnval_champ_56 = base.Columns[k.dai("", 62760)];
                this.columnval_champ_57 = base.Columns[k.dai("", 59113)];
                this.columnval_champ_58 = base.Columns[k.dai("", 62718)];
                this.columnval_champ_59 = base.Columns[k.dai("", 62860)];
                this.columnval_champ_60 = base.Columns[k.dai("", 59069)];
                this.columnval_champ_61 = base.Columns[k.dai("", 63572)];
                this.columnval_champ_62 = base.Columns[k.dai("", 63002)];
                this.columnval_champ_63 = base.Columns[k.dai("", 58783)];
                this.columnval_champ_64 = base.Columns[k.dai("", 57860)];
                this.columnval_champ_65 = base.Columns[k.dai("", 62021)];
                this.columnval_champ_66 = base.Columns[k.dai("", 59780)];
                this.columnval_champ_67 = base.Columns[k.dai("", 61223)];
                this.columnval_champ_68 = base.Columns[k.dai("", 63364)];
                this.columnval_champ_69 = base.Columns[k.dai("", 62694)];
                this.columnval_champ_70 = base.Columns[k.dai("", 62028)];
                this.columnval_champ_71 = base.Columns[k.dai("", 63520)];
                this.columnval_champ_72 = base.Columns[k.dai("", 61749)];
                this.columnval_champ_73 = base.Columns[k.dai("", 63500)];
                this.columnval_champ_74 = base.Columns[k.dai("", 62055)];
                this.columnval_champ_75 = base.Columns[k.dai("", 57555)];
                this.columnval_champ_76 = base.Columns[k.dai("", 60622)];
                this.columnval_champ_77 = base.Columns[k.dai("", 62356)];
                this.columnval_champ_78 = base.Columns[k.dai("", 59761)];
                this.columnval_champ_79 = base.Columns[k.dai("", 58620)];
                this.columnval_champ_80 = base.Columns[k.dai("", 58702)];
                this.columnval_champ_81 = base.Columns[k.dai("", 60848)];
                this.columnval_champ_82 = base.Columns[k.dai("", 59481)];
                this.columnval_champ_83 = base.Columns[k.dai("", 61736)];
                this.columnval_champ_84 = base.Columns[k.dai("", 61994)];
                this.columnval_champ_85 = base.Columns[k.dai("", 61643)];
                this.columnval_champ_86 = base.Columns[k.dai("", 60442)];
                this.columnval_champ_87 = base.Columns[k.dai("", 62146)];
                this.columnval_champ_88 = base.Columns[k.dai("", 57546)];
                this.columnval_champ_89 = base.Columns[k.dai("", 60149)];
                this.columnval_champ_90 = base.Columns[k.dai("", 61034)];
                this.columnval_champ_91 = base.Columns[k.dai("", 58629)];
                this.columnval_champ_92 = base.Columns[k.dai("", 61109)];
                this.columnval_champ_93 = base.Columns[k.dai("", 58895)];
                this.columnval_champ_94 = base.Columns[k.dai("", 60250)];
                this.columnval_champ_95 = base.Columns[k.dai("", 62616)];
                this.columnval_champ_96 = base.Columns[k.dai("", 61656)];
                this.columnval_champ_97 = base.Columns[k.dai("", 58354)];
                this.columnval_champ_98 = base.Columns[k.dai("", 62429)];
                this.columnval_champ_99 = base.Columns[k.dai("", 57833)];
                this.columnval_champ_100= base.Columns[k.dai("", 57990)];
            }
        }
    }
}
