#pragma warning disable 1591
// Generated from the parts' uses of dsMetaData0.
namespace ReflexClient.Common {
    
    public partial class dsMetaData0 : global::System.Data.DataSet {
        
        private crmd_meta_dataDataTable tablecrmd_meta_data;
        
        public dsMetaData0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmd_meta_dataDataTable crmd_meta_data {
            get {
                return this.tablecrmd_meta_data;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsMetaData0 cln = ((dsMetaData0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmd_meta_data = ((crmd_meta_dataDataTable)(base.Tables["crmd_meta_data"]));
            if ((this.tablecrmd_meta_data != null)) {
                this.tablecrmd_meta_data.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsMetaData0";
            this.EnforceConstraints = true;
            this.tablecrmd_meta_data = new crmd_meta_dataDataTable();
            base.Tables.Add(this.tablecrmd_meta_data);
        }
        
        public delegate void crmd_meta_dataRowChangeEventHandler(object sender, crmd_meta_dataRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class crmd_meta_dataDataTable : global::System.Data.TypedTableBase<crmd_meta_dataRow> {
            
            private global::System.Data.DataColumn columnData;
            
            public crmd_meta_dataDataTable() {
                this.TableName = "crmd_meta_data";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn id_meta_dataColumn {
                get {
                    return this.columnid_meta_data;
                }
            }
            
            public global::System.Data.DataColumn DataColumn {
                get {
                    return this.columnData;
                }
            }
            
            public global::System.Data.DataColumn id_tableColumn {
                get {
                    return this.columnid_table;
                }
            }
            
            public global::System.Data.DataColumn id_cle_tableColumn {
                get {
                    return this.columnid_cle_table;
                }
            }
            
            public global::System.Data.DataColumn num_bloc_centaineColumn {
                get {
                    return this.columnnum_bloc_centaine;
                }
            }
            
            public global::System.Data.DataColumn annuleColumn {
                get {
                    return this.columnannule;
                }
            }
            
            public global::System.Data.DataColumn val_champ_1Column {
                get {
                    return this.columnval_champ_1;
                }
            }
            
            public global::System.Data.DataColumn val_champ_2Column {
                get {
                    return this.columnval_champ_2;
                }
            }
            
            public global::System.Data.DataColumn val_champ_3Column {
                get {
                    return this.columnval_champ_3;
                }
            }
            
            public global::System.Data.DataColumn val_champ_4Column {
                get {
                    return this.columnval_champ_4;
                }
            }
            
            public global::System.Data.DataColumn val_champ_5Column {
                get {
                    return this.columnval_champ_5;
                }
            }
            
            public global::System.Data.DataColumn val_champ_6Column {
                get {
                    return this.columnval_champ_6;
                }
            }
            
            public global::System.Data.DataColumn val_champ_7Column {
                get {
                    return this.columnval_champ_7;
                }
            }
            
            public global::System.Data.DataColumn val_champ_8Column {
                get {
                    return this.columnval_champ_8;
                }
            }
            
            public global::System.Data.DataColumn val_champ_9Column {
                get {
                    return this.columnval_champ_9;
                }
            }
            
            public global::System.Data.DataColumn val_champ_10Column {
                get {
                    return this.columnval_champ_10;
                }
            }
            
            public global::System.Data.DataColumn val_champ_11Column {
                get {
                    return this.columnval_champ_11;
                }
            }
            
            public global::System.Data.DataColumn val_champ_12Column {
                get {
                    return this.columnval_champ_12;
                }
            }
            
            public global::System.Data.DataColumn val_champ_13Column {
                get {
                    return this.columnval_champ_13;
                }
            }
            
            public global::System.Data.DataColumn val_champ_14Column {
                get {
                    return this.columnval_champ_14;
                }
            }
            
            public global::System.Data.DataColumn val_champ_15Column {
                get {
                    return this.columnval_champ_15;
                }
            }
            
            public global::System.Data.DataColumn val_champ_16Column {
                get {
                    return this.columnval_champ_16;
                }
            }
            
            public global::System.Data.DataColumn val_champ_17Column {
                get {
                    return this.columnval_champ_17;
                }
            }
            
            public global::System.Data.DataColumn val_champ_18Column {
                get {
                    return this.columnval_champ_18;
                }
            }
            
            public global::System.Data.DataColumn val_champ_19Column {
                get {
                    return this.columnval_champ_19;
                }
            }
            
            public global::System.Data.DataColumn val_champ_20Column {
                get {
                    return this.columnval_champ_20;
                }
            }
            
            public global::System.Data.DataColumn val_champ_21Column {
                get {
                    return this.columnval_champ_21;
                }
            }
            
            public global::System.Data.DataColumn val_champ_22Column {
                get {
                    return this.columnval_champ_22;
                }
            }
            
            public global::System.Data.DataColumn val_champ_23Column {
                get {
                    return this.columnval_champ_23;
                }
            }
            
            public global::System.Data.DataColumn val_champ_24Column {
                get {
                    return this.columnval_champ_24;
                }
            }
            
            public global::System.Data.DataColumn val_champ_25Column {
                get {
                    return this.columnval_champ_25;
                }
            }
            
            public global::System.Data.DataColumn val_champ_26Column {
                get {
                    return this.columnval_champ_26;
                }
            }
            
            public global::System.Data.DataColumn val_champ_27Column {
                get {
                    return this.columnval_champ_27;
                }
            }
            
            public global::System.Data.DataColumn val_champ_28Column {
                get {
                    return this.columnval_champ_28;
                }
            }
            
            public global::System.Data.DataColumn val_champ_29Column {
                get {
                    return this.columnval_champ_29;
                }
            }
            
            public global::System.Data.DataColumn val_champ_30Column {
                get {
                    return this.columnval_champ_30;
                }
            }
            
            public global::System.Data.DataColumn val_champ_31Column {
                get {
                    return this.columnval_champ_31;
                }
            }
            
            public global::System.Data.DataColumn val_champ_32Column {
                get {
                    return this.columnval_champ_32;
                }
            }
            
            public global::System.Data.DataColumn val_champ_33Column {
                get {
                    return this.columnval_champ_33;
                }
            }
            
            public global::System.Data.DataColumn val_champ_34Column {
                get {
                    return this.columnval_champ_34;
                }
            }
            
            public global::System.Data.DataColumn val_champ_35Column {
                get {
                    return this.columnval_champ_35;
                }
            }
            
            public global::System.Data.DataColumn val_champ_36Column {
                get {
                    return this.columnval_champ_36;
                }
            }
            
            public global::System.Data.DataColumn val_champ_37Column {
                get {
                    return this.columnval_champ_37;
                }
            }
            
            public global::System.Data.DataColumn val_champ_38Column {
                get {
                    return this.columnval_champ_38;
                }
            }
            
            public global::System.Data.DataColumn val_champ_39Column {
                get {
                    return this.columnval_champ_39;
                }
            }
            
            public global::System.Data.DataColumn val_champ_40Column {
                get {
                    return this.columnval_champ_40;
                }
            }
            
            public global::System.Data.DataColumn val_champ_41Column {
                get {
                    return this.columnval_champ_41;
                }
            }
            
            public global::System.Data.DataColumn val_champ_42Column {
                get {
                    return this.columnval_champ_42;
                }
            }
            
            public global::System.Data.DataColumn val_champ_43Column {
                get {
                    return this.columnval_champ_43;
                }
            }
            
            public global::System.Data.DataColumn val_champ_44Column {
                get {
                    return this.columnval_champ_44;
                }
            }
            
            public global::System.Data.DataColumn val_champ_45Column {
                get {
                    return this.columnval_champ_45;
                }
            }
            
            public global::System.Data.DataColumn val_champ_46Column {
                get {
                    return this.columnval_champ_46;
                }
            }
            
            public global::System.Data.DataColumn val_champ_47Column {
                get {
                    return this.columnval_champ_47;
                }
            }
            
            public global::System.Data.DataColumn val_champ_48Column {
                get {
                    return this.columnval_champ_48;
                }
            }
            
            public global::System.Data.DataColumn val_champ_49Column {
                get {
                    return this.columnval_champ_49;
                }
            }
            
            public global::System.Data.DataColumn val_champ_50Column {
                get {
                    return this.columnval_champ_50;
                }
            }
            
            public global::System.Data.DataColumn val_champ_51Column {
                get {
                    return this.columnval_champ_51;
                }
            }
            
            public global::System.Data.DataColumn val_champ_52Column {
                get {
                    return this.columnval_champ_52;
                }
            }
            
            public global::System.Data.DataColumn val_champ_53Column {
                get {
                    return this.columnval_champ_53;
                }
            }
            
            public global::System.Data.DataColumn val_champ_54Column {
                get {
                    return this.columnval_champ_54;
                }
            }
            
            public global::System.Data.DataColumn val_champ_55Column {
                get {
                    return this.columnval_champ_55;
                }
            }
            
            public global::System.Data.DataColumn val_champ_56Column {
                get {
                    return this.columnval_champ_56;
                }
            }
            
            public global::System.Data.DataColumn val_champ_57Column {
                get {
                    return this.columnval_champ_57;
                }
            }
            
            public global::System.Data.DataColumn val_champ_58Column {
                get {
                    return this.columnval_champ_58;
                }
            }
            
            public global::System.Data.DataColumn val_champ_59Column {
                get {
                    return this.columnval_champ_59;
                }
            }
            
            public global::System.Data.DataColumn val_champ_60Column {
                get {
                    return this.columnval_champ_60;
                }
            }
            
            public global::System.Data.DataColumn val_champ_61Column {
                get {
                    return this.columnval_champ_61;
                }
            }
            
            public global::System.Data.DataColumn val_champ_62Column {
                get {
                    return this.columnval_champ_62;
                }
            }
            
            public global::System.Data.DataColumn val_champ_63Column {
                get {
                    return this.columnval_champ_63;
                }
            }
            
            public global::System.Data.DataColumn val_champ_64Column {
                get {
                    return this.columnval_champ_64;
                }
            }
            
            public global::System.Data.DataColumn val_champ_65Column {
                get {
                    return this.columnval_champ_65;
                }
            }
            
            public global::System.Data.DataColumn val_champ_66Column {
                get {
                    return this.columnval_champ_66;
                }
            }
            
            public global::System.Data.DataColumn val_champ_67Column {
                get {
                    return this.columnval_champ_67;
                }
            }
            
            public global::System.Data.DataColumn val_champ_68Column {
                get {
                    return this.columnval_champ_68;
                }
            }
            
            public global::System.Data.DataColumn val_champ_69Column {
                get {
                    return this.columnval_champ_69;
                }
            }
            
            public global::System.Data.DataColumn val_champ_70Column {
                get {
                    return this.columnval_champ_70;
                }
            }
            
            public global::System.Data.DataColumn val_champ_71Column {
                get {
                    return this.columnval_champ_71;
                }
            }
            
            public global::System.Data.DataColumn val_champ_72Column {
                get {
                    return this.columnval_champ_72;
                }
            }
            
            public global::System.Data.DataColumn val_champ_73Column {
                get {
                    return this.columnval_champ_73;
                }
            }
            
            public global::System.Data.DataColumn val_champ_74Column {
                get {
                    return this.columnval_champ_74;
                }
            }
            
            public global::System.Data.DataColumn val_champ_75Column {
                get {
                    return this.columnval_champ_75;
                }
            }
            
            public global::System.Data.DataColumn val_champ_76Column {
                get {
                    return this.columnval_champ_76;
                }
            }
            
            public global::System.Data.DataColumn val_champ_77Column {
                get {
                    return this.columnval_champ_77;
                }
            }
            
            public global::System.Data.DataColumn val_champ_78Column {
                get {
                    return this.columnval_champ_78;
                }
            }
            
            public global::System.Data.DataColumn val_champ_79Column {
                get {
                    return this.columnval_champ_79;
                }
            }
            
            public global::System.Data.DataColumn val_champ_80Column {
                get {
                    return this.columnval_champ_80;
                }
            }
            
            public global::System.Data.DataColumn val_champ_81Column {
                get {
                    return this.columnval_champ_81;
                }
            }
            
            public global::System.Data.DataColumn val_champ_82Column {
                get {
                    return this.columnval_champ_82;
                }
            }
            
            public global::System.Data.DataColumn val_champ_83Column {
                get {
                    return this.columnval_champ_83;
                }
            }
            
            public global::System.Data.DataColumn val_champ_84Column {
                get {
                    return this.columnval_champ_84;
                }
            }
            
            public global::System.Data.DataColumn val_champ_85Column {
                get {
                    return this.columnval_champ_85;
                }
            }
            
            public global::System.Data.DataColumn val_champ_86Column {
                get {
                    return this.columnval_champ_86;
                }
            }
            
            public global::System.Data.DataColumn val_champ_87Column {
                get {
                    return this.columnval_champ_87;
                }
            }
            
            public global::System.Data.DataColumn val_champ_88Column {
                get {
                    return this.columnval_champ_88;
                }
            }
            
            public global::System.Data.DataColumn val_champ_89Column {
                get {
                    return this.columnval_champ_89;
                }
            }
            
            public global::System.Data.DataColumn val_champ_90Column {
                get {
                    return this.columnval_champ_90;
                }
            }
            
            public global::System.Data.DataColumn val_champ_91Column {
                get {
                    return this.columnval_champ_91;
                }
            }
            
            public global::System.Data.DataColumn val_champ_92Column {
                get {
                    return this.columnval_champ_92;
                }
            }
            
            public global::System.Data.DataColumn val_champ_93Column {
                get {
                    return this.columnval_champ_93;
                }
            }
            
            public global::System.Data.DataColumn val_champ_94Column {
                get {
                    return this.columnval_champ_94;
                }
            }
            
            public global::System.Data.DataColumn val_champ_95Column {
                get {
                    return this.columnval_champ_95;
                }
            }
            
            public global::System.Data.DataColumn val_champ_96Column {
                get {
                    return this.columnval_champ_96;
                }
            }
            
            public global::System.Data.DataColumn val_champ_97Column {
                get {
                    return this.columnval_champ_97;
                }
            }
            
            public global::System.Data.DataColumn val_champ_98Column {
                get {
                    return this.columnval_champ_98;
                }
            }
            
            public global::System.Data.DataColumn val_champ_99Column {
                get {
                    return this.columnval_champ_99;
                }
            }
            
            public global::System.Data.DataColumn val_champ_100Column {
                get {
                    return this.columnval_champ_100;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crmd_meta_dataRow this[int index] {
                get {
                    return ((crmd_meta_dataRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmd_meta_dataRow(crmd_meta_dataRow row) {
                this.Rows.Add(row);
            }
            
            public crmd_meta_dataRow Newcrmd_meta_dataRow() {
                return ((crmd_meta_dataRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmd_meta_dataDataTable cln = ((crmd_meta_dataDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmd_meta_dataDataTable();
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmd_meta_dataRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmd_meta_dataRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crmd_meta_dataRow : global::System.Data.DataRow {
            
            private crmd_meta_dataDataTable tablecrmd_meta_data;
            
            internal crmd_meta_dataRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmd_meta_data = ((crmd_meta_dataDataTable)(this.Table));
            }
            
            public int id_meta_data {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_meta_data.id_meta_dataColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_meta_data\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.id_meta_dataColumn] = value;
                }
            }
            
            public string Data {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.DataColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Data\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.DataColumn] = value;
                }
            }
            
            public byte id_table {
                get {
                    try {
                        return ((byte)(this[this.tablecrmd_meta_data.id_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_table\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.id_tableColumn] = value;
                }
            }
            
            public int id_cle_table {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_meta_data.id_cle_tableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_cle_table\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.id_cle_tableColumn] = value;
                }
            }
            
            public int num_bloc_centaine {
                get {
                    try {
                        return ((int)(this[this.tablecrmd_meta_data.num_bloc_centaineColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'num_bloc_centaine\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.num_bloc_centaineColumn] = value;
                }
            }
            
            public bool annule {
                get {
                    try {
                        return ((bool)(this[this.tablecrmd_meta_data.annuleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'annule\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.annuleColumn] = value;
                }
            }
            
            public string val_champ_1 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_1Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_1\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_1Column] = value;
                }
            }
            
            public string val_champ_2 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_2Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_2\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_2Column] = value;
                }
            }
            
            public string val_champ_3 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_3Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_3\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_3Column] = value;
                }
            }
            
            public string val_champ_4 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_4Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_4\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_4Column] = value;
                }
            }
            
            public string val_champ_5 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_5Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_5\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_5Column] = value;
                }
            }
            
            public string val_champ_6 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_6Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_6\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_6Column] = value;
                }
            }
            
            public string val_champ_7 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_7Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_7\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_7Column] = value;
                }
            }
            
            public string val_champ_8 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_8Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_8\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_8Column] = value;
                }
            }
            
            public string val_champ_9 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_9Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_9\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_9Column] = value;
                }
            }
            
            public string val_champ_10 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_10Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_10\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_10Column] = value;
                }
            }
            
            public string val_champ_11 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_11Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_11\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_11Column] = value;
                }
            }
            
            public string val_champ_12 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_12Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_12\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_12Column] = value;
                }
            }
            
            public string val_champ_13 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_13Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_13\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_13Column] = value;
                }
            }
            
            public string val_champ_14 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_14Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_14\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_14Column] = value;
                }
            }
            
            public string val_champ_15 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_15Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_15\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_15Column] = value;
                }
            }
            
            public string val_champ_16 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_16Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_16\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_16Column] = value;
                }
            }
            
            public string val_champ_17 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_17Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_17\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_17Column] = value;
                }
            }
            
            public string val_champ_18 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_18Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_18\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_18Column] = value;
                }
            }
            
            public string val_champ_19 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_19Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_19\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_19Column] = value;
                }
            }
            
            public string val_champ_20 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_20Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_20\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_20Column] = value;
                }
            }
            
            public string val_champ_21 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_21Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_21\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_21Column] = value;
                }
            }
            
            public string val_champ_22 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_22Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_22\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_22Column] = value;
                }
            }
            
            public string val_champ_23 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_23Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_23\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_23Column] = value;
                }
            }
            
            public string val_champ_24 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_24Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_24\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_24Column] = value;
                }
            }
            
            public string val_champ_25 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_25Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_25\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_25Column] = value;
                }
            }
            
            public string val_champ_26 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_26Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_26\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_26Column] = value;
                }
            }
            
            public string val_champ_27 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_27Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_27\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_27Column] = value;
                }
            }
            
            public string val_champ_28 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_28Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_28\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_28Column] = value;
                }
            }
            
            public string val_champ_29 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_29Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_29\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_29Column] = value;
                }
            }
            
            public string val_champ_30 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_30Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_30\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_30Column] = value;
                }
            }
            
            public string val_champ_31 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_31Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_31\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_31Column] = value;
                }
            }
            
            public string val_champ_32 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_32Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_32\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_32Column] = value;
                }
            }
            
            public string val_champ_33 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_33Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_33\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_33Column] = value;
                }
            }
            
            public string val_champ_34 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_34Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_34\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_34Column] = value;
                }
            }
            
            public string val_champ_35 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_35Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_35\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_35Column] = value;
                }
            }
            
            public string val_champ_36 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_36Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_36\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_36Column] = value;
                }
            }
            
            public string val_champ_37 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_37Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_37\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_37Column] = value;
                }
            }
            
            public string val_champ_38 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_38Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_38\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_38Column] = value;
                }
            }
            
            public string val_champ_39 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_39Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_39\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_39Column] = value;
                }
            }
            
            public string val_champ_40 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_40Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_40\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_40Column] = value;
                }
            }
            
            public string val_champ_41 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_41Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_41\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_41Column] = value;
                }
            }
            
            public string val_champ_42 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_42Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_42\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_42Column] = value;
                }
            }
            
            public string val_champ_43 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_43Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_43\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_43Column] = value;
                }
            }
            
            public string val_champ_44 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_44Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_44\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_44Column] = value;
                }
            }
            
            public string val_champ_45 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_45Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_45\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_45Column] = value;
                }
            }
            
            public string val_champ_46 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_46Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_46\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_46Column] = value;
                }
            }
            
            public string val_champ_47 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_47Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_47\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_47Column] = value;
                }
            }
            
            public string val_champ_48 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_48Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_48\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_48Column] = value;
                }
            }
            
            public string val_champ_49 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_49Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_49\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_49Column] = value;
                }
            }
            
            public string val_champ_50 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_50Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_50\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_50Column] = value;
                }
            }
            
            public string val_champ_51 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_51Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_51\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_51Column] = value;
                }
            }
            
            public string val_champ_52 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_52Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_52\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_52Column] = value;
                }
            }
            
            public string val_champ_53 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_53Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_53\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_53Column] = value;
                }
            }
            
            public string val_champ_54 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_54Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_54\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_54Column] = value;
                }
            }
            
            public string val_champ_55 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_55Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_55\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_55Column] = value;
                }
            }
            
            public string val_champ_56 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_56Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_56\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_56Column] = value;
                }
            }
            
            public string val_champ_57 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_57Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_57\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_57Column] = value;
                }
            }
            
            public string val_champ_58 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_58Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_58\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_58Column] = value;
                }
            }
            
            public string val_champ_59 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_59Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_59\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_59Column] = value;
                }
            }
            
            public string val_champ_60 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_60Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_60\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_60Column] = value;
                }
            }
            
            public string val_champ_61 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_61Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_61\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_61Column] = value;
                }
            }
            
            public string val_champ_62 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_62Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_62\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_62Column] = value;
                }
            }
            
            public string val_champ_63 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_63Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_63\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_63Column] = value;
                }
            }
            
            public string val_champ_64 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_64Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_64\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_64Column] = value;
                }
            }
            
            public string val_champ_65 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_65Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_65\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_65Column] = value;
                }
            }
            
            public string val_champ_66 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_66Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_66\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_66Column] = value;
                }
            }
            
            public string val_champ_67 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_67Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_67\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_67Column] = value;
                }
            }
            
            public string val_champ_68 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_68Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_68\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_68Column] = value;
                }
            }
            
            public string val_champ_69 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_69Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_69\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_69Column] = value;
                }
            }
            
            public string val_champ_70 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_70Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_70\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_70Column] = value;
                }
            }
            
            public string val_champ_71 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_71Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_71\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_71Column] = value;
                }
            }
            
            public string val_champ_72 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_72Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_72\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_72Column] = value;
                }
            }
            
            public string val_champ_73 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_73Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_73\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_73Column] = value;
                }
            }
            
            public string val_champ_74 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_74Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_74\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_74Column] = value;
                }
            }
            
            public string val_champ_75 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_75Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_75\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_75Column] = value;
                }
            }
            
            public string val_champ_76 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_76Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_76\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_76Column] = value;
                }
            }
            
            public string val_champ_77 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_77Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_77\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_77Column] = value;
                }
            }
            
            public string val_champ_78 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_78Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_78\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_78Column] = value;
                }
            }
            
            public string val_champ_79 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_79Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_79\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_79Column] = value;
                }
            }
            
            public string val_champ_80 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_80Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_80\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_80Column] = value;
                }
            }
            
            public string val_champ_81 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_81Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_81\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_81Column] = value;
                }
            }
            
            public string val_champ_82 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_82Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_82\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_82Column] = value;
                }
            }
            
            public string val_champ_83 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_83Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_83\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_83Column] = value;
                }
            }
            
            public string val_champ_84 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_84Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_84\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_84Column] = value;
                }
            }
            
            public string val_champ_85 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_85Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_85\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_85Column] = value;
                }
            }
            
            public string val_champ_86 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_86Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_86\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_86Column] = value;
                }
            }
            
            public string val_champ_87 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_87Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_87\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_87Column] = value;
                }
            }
            
            public string val_champ_88 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_88Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_88\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_88Column] = value;
                }
            }
            
            public string val_champ_89 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_89Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_89\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_89Column] = value;
                }
            }
            
            public string val_champ_90 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_90Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_90\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_90Column] = value;
                }
            }
            
            public string val_champ_91 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_91Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_91\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_91Column] = value;
                }
            }
            
            public string val_champ_92 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_92Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_92\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_92Column] = value;
                }
            }
            
            public string val_champ_93 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_93Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_93\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_93Column] = value;
                }
            }
            
            public string val_champ_94 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_94Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_94\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_94Column] = value;
                }
            }
            
            public string val_champ_95 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_95Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_95\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_95Column] = value;
                }
            }
            
            public string val_champ_96 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_96Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_96\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_96Column] = value;
                }
            }
            
            public string val_champ_97 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_97Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_97\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_97Column] = value;
                }
            }
            
            public string val_champ_98 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_98Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_98\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_98Column] = value;
                }
            }
            
            public string val_champ_99 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_99Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_99\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_99Column] = value;
                }
            }
            
            public string val_champ_100 {
                get {
                    try {
                        return ((string)(this[this.tablecrmd_meta_data.val_champ_100Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'val_champ_100\' in table \'crmd_meta_data\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmd_meta_data.val_champ_100Column] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crmd_meta_dataRowChangeEvent : global::System.EventArgs {
            
            private crmd_meta_dataRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crmd_meta_dataRowChangeEvent(crmd_meta_dataRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crmd_meta_dataRow Row {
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
