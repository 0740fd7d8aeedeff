#pragma warning disable 1591
// Generated from the parts' uses of dsCubeSchema.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsCubeSchema")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsCubeSchema : global::System.Data.DataSet {
        
        private dtCubeChampDataTable tabledtCubeChamp;
        
        private dtCubeGroupeDataTable tabledtCubeGroupe;
        
        private dtCubeInfoDataTable tabledtCubeInfo;
        
        private dtExternalPushDataTable tabledtExternalPush;
        
        private dtListColumnsDataTable tabledtListColumns;
        
        public dsCubeSchema() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public dtCubeChampDataTable dtCubeChamp {
            get {
                return this.tabledtCubeChamp;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public dtCubeGroupeDataTable dtCubeGroupe {
            get {
                return this.tabledtCubeGroupe;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public dtCubeInfoDataTable dtCubeInfo {
            get {
                return this.tabledtCubeInfo;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public dtExternalPushDataTable dtExternalPush {
            get {
                return this.tabledtExternalPush;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public dtListColumnsDataTable dtListColumns {
            get {
                return this.tabledtListColumns;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsCubeSchema cln = ((dsCubeSchema)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tabledtCubeChamp = ((dtCubeChampDataTable)(base.Tables["dtCubeChamp"]));
            if ((this.tabledtCubeChamp != null)) {
                this.tabledtCubeChamp.InitVars();
            }
            this.tabledtCubeGroupe = ((dtCubeGroupeDataTable)(base.Tables["dtCubeGroupe"]));
            if ((this.tabledtCubeGroupe != null)) {
                this.tabledtCubeGroupe.InitVars();
            }
            this.tabledtCubeInfo = ((dtCubeInfoDataTable)(base.Tables["dtCubeInfo"]));
            if ((this.tabledtCubeInfo != null)) {
                this.tabledtCubeInfo.InitVars();
            }
            this.tabledtExternalPush = ((dtExternalPushDataTable)(base.Tables["dtExternalPush"]));
            if ((this.tabledtExternalPush != null)) {
                this.tabledtExternalPush.InitVars();
            }
            this.tabledtListColumns = ((dtListColumnsDataTable)(base.Tables["dtListColumns"]));
            if ((this.tabledtListColumns != null)) {
                this.tabledtListColumns.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsCubeSchema";
            this.EnforceConstraints = true;
            this.tabledtCubeChamp = new dtCubeChampDataTable();
            base.Tables.Add(this.tabledtCubeChamp);
            this.tabledtCubeGroupe = new dtCubeGroupeDataTable();
            base.Tables.Add(this.tabledtCubeGroupe);
            this.tabledtCubeInfo = new dtCubeInfoDataTable();
            base.Tables.Add(this.tabledtCubeInfo);
            this.tabledtExternalPush = new dtExternalPushDataTable();
            base.Tables.Add(this.tabledtExternalPush);
            this.tabledtListColumns = new dtListColumnsDataTable();
            base.Tables.Add(this.tabledtListColumns);
        }
        
        public delegate void dtCubeChampRowChangeEventHandler(object sender, dtCubeChampRowChangeEvent e);
        
        public delegate void dtCubeGroupeRowChangeEventHandler(object sender, dtCubeGroupeRowChangeEvent e);
        
        public delegate void dtCubeInfoRowChangeEventHandler(object sender, dtCubeInfoRowChangeEvent e);
        
        public delegate void dtExternalPushRowChangeEventHandler(object sender, dtExternalPushRowChangeEvent e);
        
        public delegate void dtListColumnsRowChangeEventHandler(object sender, dtListColumnsRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class dtCubeChampDataTable : global::System.Data.TypedTableBase<dtCubeChampRow> {
            
            private global::System.Data.DataColumn columnFieldName;
            
            private global::System.Data.DataColumn columnList_LongName;
            
            private global::System.Data.DataColumn columnShortName;
            
            private global::System.Data.DataColumn columnGroupName;
            
            private global::System.Data.DataColumn columnList_Width;
            
            private global::System.Data.DataColumn columnList_SumVisible;
            
            private global::System.Data.DataColumn columnDisplayParent;
            
            private global::System.Data.DataColumn columnList_GridEnabled;
            
            private global::System.Data.DataColumn columnCube_CatDigits;
            
            private global::System.Data.DataColumn columnList_DecimalDigits;
            
            private global::System.Data.DataColumn columnCube_MeasureStyle;
            
            private global::System.Data.DataColumn columnCube_Operat;
            
            private global::System.Data.DataColumn columnCube_OperandA;
            
            private global::System.Data.DataColumn columnCube_OperandB;
            
            private global::System.Data.DataColumn columnCube_Expression;
            
            private global::System.Data.DataColumn columnList_Id_Style;
            
            private global::System.Data.DataColumn columnCube_CatStyle;
            
            private global::System.Data.DataColumn columnCube_Colorization;
            
            private global::System.Data.DataColumn columnCube_DisplayFieldName;
            
            private global::System.Data.DataColumn columnCube_LongName;
            
            private global::System.Data.DataColumn columnCube_Axis;
            
            private global::System.Data.DataColumn columnTextTrue;
            
            private global::System.Data.DataColumn columnTextFalse;
            
            private global::System.Data.DataColumn columnHS_SQLSelect;
            
            private global::System.Data.DataColumn columnHS_SQLGroupBy;
            
            private global::System.Data.DataColumn columnHS_SQLJoin;
            
            private global::System.Data.DataColumn columnList_Field;
            
            private global::System.Data.DataColumn columnList_FilterEnabled;
            
            private global::System.Data.DataColumn columnCube_SQLSelect;
            
            private global::System.Data.DataColumn columnList_SQLSelect;
            
            private global::System.Data.DataColumn columnDisplayTableId;
            
            private global::System.Data.DataColumn columnJoinTableId;
            
            private global::System.Data.DataColumn columnMayBeEmpty;
            
            private global::System.Data.DataColumn columnDisplayColumn;
            
            private global::System.Data.DataColumn columnDisplay;
            
            private global::System.Data.DataColumn columnJoinAlias;
            
            private global::System.Data.DataColumn columnCube_ParentFieldName;
            
            private global::System.Data.DataColumn columnBoolFieldName;
            
            private global::System.Data.DataColumn columnTextNull;
            
            private global::System.Data.DataColumn columnCodColumn;
            
            private global::System.Data.DataColumn columnCod;
            
            private global::System.Data.DataColumn columnCube_DecimalDigits;
            
            private global::System.Data.DataColumn columnTyp_Generique;
            
            private global::System.Data.DataColumn columnCodParent;
            
            private global::System.Data.DataColumn columnCube_Width;
            
            private global::System.Data.DataColumn columnPosition;
            
            private global::System.Data.DataColumn columnList_HeaderText;
            
            private global::System.Data.DataColumn columnRacineCle;
            
            private global::System.Data.DataColumn columnConsolidation;
            
            private global::System.Data.DataColumn columnStandard;
            
            private global::System.Data.DataColumn columnDisplayAlias;
            
            private global::System.Data.DataColumn columnCube_DisplaySQLSelect;
            
            private global::System.Data.DataColumn columnList_InDisplayTable;
            
            private global::System.Data.DataColumn columnConfidentiel;
            
            private global::System.Data.DataColumn columnCube_FilterEnabled;
            
            private global::System.Data.DataColumn columnTranslate_SQL;
            
            private global::System.Data.DataColumn columnCube_AxisEnabled;
            
            private global::System.Data.DataColumn columnExternal;
            
            private global::System.Data.DataColumn columnNotFilledCode;
            
            private global::System.Data.DataColumn columnData;
            
            private global::System.Data.DataColumn columnCondensedShortName;
            
            private global::System.Data.DataColumn columnDeactive;
            
            private global::System.Data.DataColumn columnExternal_Name;
            
            private global::System.Data.DataColumn columnGroupType;
            
            private global::System.Data.DataColumn columnLongName;
            
            private global::System.Data.DataColumn columnParentName;
            
            private global::System.Data.DataColumn columnStandard_Name;
            
            private dtCubeChampRowChangeEventHandler dtCubeChampRowDeletedHandler;
            
            private dtCubeChampRowChangeEventHandler dtCubeChampRowDeletingHandler;
            
            public event dtCubeChampRowChangeEventHandler dtCubeChampRowChanging;
            
            public event dtCubeChampRowChangeEventHandler dtCubeChampRowChanged;
            
            public dtCubeChampDataTable() {
                this.TableName = "dtCubeChamp";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn FieldNameColumn {
                get {
                    return this.columnFieldName;
                }
            }
            
            public global::System.Data.DataColumn List_LongNameColumn {
                get {
                    return this.columnList_LongName;
                }
            }
            
            public global::System.Data.DataColumn ShortNameColumn {
                get {
                    return this.columnShortName;
                }
            }
            
            public global::System.Data.DataColumn GroupNameColumn {
                get {
                    return this.columnGroupName;
                }
            }
            
            public global::System.Data.DataColumn List_WidthColumn {
                get {
                    return this.columnList_Width;
                }
            }
            
            public global::System.Data.DataColumn List_SumVisibleColumn {
                get {
                    return this.columnList_SumVisible;
                }
            }
            
            public global::System.Data.DataColumn DisplayParentColumn {
                get {
                    return this.columnDisplayParent;
                }
            }
            
            public global::System.Data.DataColumn List_GridEnabledColumn {
                get {
                    return this.columnList_GridEnabled;
                }
            }
            
            public global::System.Data.DataColumn Cube_CatDigitsColumn {
                get {
                    return this.columnCube_CatDigits;
                }
            }
            
            public global::System.Data.DataColumn List_DecimalDigitsColumn {
                get {
                    return this.columnList_DecimalDigits;
                }
            }
            
            public global::System.Data.DataColumn Cube_MeasureStyleColumn {
                get {
                    return this.columnCube_MeasureStyle;
                }
            }
            
            public global::System.Data.DataColumn Cube_OperatColumn {
                get {
                    return this.columnCube_Operat;
                }
            }
            
            public global::System.Data.DataColumn Cube_OperandAColumn {
                get {
                    return this.columnCube_OperandA;
                }
            }
            
            public global::System.Data.DataColumn Cube_OperandBColumn {
                get {
                    return this.columnCube_OperandB;
                }
            }
            
            public global::System.Data.DataColumn Cube_ExpressionColumn {
                get {
                    return this.columnCube_Expression;
                }
            }
            
            public global::System.Data.DataColumn List_Id_StyleColumn {
                get {
                    return this.columnList_Id_Style;
                }
            }
            
            public global::System.Data.DataColumn Cube_CatStyleColumn {
                get {
                    return this.columnCube_CatStyle;
                }
            }
            
            public global::System.Data.DataColumn Cube_ColorizationColumn {
                get {
                    return this.columnCube_Colorization;
                }
            }
            
            public global::System.Data.DataColumn Cube_DisplayFieldNameColumn {
                get {
                    return this.columnCube_DisplayFieldName;
                }
            }
            
            public global::System.Data.DataColumn Cube_LongNameColumn {
                get {
                    return this.columnCube_LongName;
                }
            }
            
            public global::System.Data.DataColumn Cube_AxisColumn {
                get {
                    return this.columnCube_Axis;
                }
            }
            
            public global::System.Data.DataColumn TextTrueColumn {
                get {
                    return this.columnTextTrue;
                }
            }
            
            public global::System.Data.DataColumn TextFalseColumn {
                get {
                    return this.columnTextFalse;
                }
            }
            
            public global::System.Data.DataColumn HS_SQLSelectColumn {
                get {
                    return this.columnHS_SQLSelect;
                }
            }
            
            public global::System.Data.DataColumn HS_SQLGroupByColumn {
                get {
                    return this.columnHS_SQLGroupBy;
                }
            }
            
            public global::System.Data.DataColumn HS_SQLJoinColumn {
                get {
                    return this.columnHS_SQLJoin;
                }
            }
            
            public global::System.Data.DataColumn List_FieldColumn {
                get {
                    return this.columnList_Field;
                }
            }
            
            public global::System.Data.DataColumn List_FilterEnabledColumn {
                get {
                    return this.columnList_FilterEnabled;
                }
            }
            
            public global::System.Data.DataColumn Cube_SQLSelectColumn {
                get {
                    return this.columnCube_SQLSelect;
                }
            }
            
            public global::System.Data.DataColumn List_SQLSelectColumn {
                get {
                    return this.columnList_SQLSelect;
                }
            }
            
            public global::System.Data.DataColumn DisplayTableIdColumn {
                get {
                    return this.columnDisplayTableId;
                }
            }
            
            public global::System.Data.DataColumn JoinTableIdColumn {
                get {
                    return this.columnJoinTableId;
                }
            }
            
            public global::System.Data.DataColumn MayBeEmptyColumn {
                get {
                    return this.columnMayBeEmpty;
                }
            }
            
            public global::System.Data.DataColumn DisplayColumnColumn {
                get {
                    return this.columnDisplayColumn;
                }
            }
            
            public global::System.Data.DataColumn DisplayColumn {
                get {
                    return this.columnDisplay;
                }
            }
            
            public global::System.Data.DataColumn JoinAliasColumn {
                get {
                    return this.columnJoinAlias;
                }
            }
            
            public global::System.Data.DataColumn Cube_ParentFieldNameColumn {
                get {
                    return this.columnCube_ParentFieldName;
                }
            }
            
            public global::System.Data.DataColumn BoolFieldNameColumn {
                get {
                    return this.columnBoolFieldName;
                }
            }
            
            public global::System.Data.DataColumn TextNullColumn {
                get {
                    return this.columnTextNull;
                }
            }
            
            public global::System.Data.DataColumn CodColumnColumn {
                get {
                    return this.columnCodColumn;
                }
            }
            
            public global::System.Data.DataColumn CodColumn {
                get {
                    return this.columnCod;
                }
            }
            
            public global::System.Data.DataColumn Cube_DecimalDigitsColumn {
                get {
                    return this.columnCube_DecimalDigits;
                }
            }
            
            public global::System.Data.DataColumn Typ_GeneriqueColumn {
                get {
                    return this.columnTyp_Generique;
                }
            }
            
            public global::System.Data.DataColumn CodParentColumn {
                get {
                    return this.columnCodParent;
                }
            }
            
            public global::System.Data.DataColumn Cube_WidthColumn {
                get {
                    return this.columnCube_Width;
                }
            }
            
            public global::System.Data.DataColumn PositionColumn {
                get {
                    return this.columnPosition;
                }
            }
            
            public global::System.Data.DataColumn List_HeaderTextColumn {
                get {
                    return this.columnList_HeaderText;
                }
            }
            
            public global::System.Data.DataColumn RacineCleColumn {
                get {
                    return this.columnRacineCle;
                }
            }
            
            public global::System.Data.DataColumn ConsolidationColumn {
                get {
                    return this.columnConsolidation;
                }
            }
            
            public global::System.Data.DataColumn StandardColumn {
                get {
                    return this.columnStandard;
                }
            }
            
            public global::System.Data.DataColumn DisplayAliasColumn {
                get {
                    return this.columnDisplayAlias;
                }
            }
            
            public global::System.Data.DataColumn Cube_DisplaySQLSelectColumn {
                get {
                    return this.columnCube_DisplaySQLSelect;
                }
            }
            
            public global::System.Data.DataColumn List_InDisplayTableColumn {
                get {
                    return this.columnList_InDisplayTable;
                }
            }
            
            public global::System.Data.DataColumn ConfidentielColumn {
                get {
                    return this.columnConfidentiel;
                }
            }
            
            public global::System.Data.DataColumn Cube_FilterEnabledColumn {
                get {
                    return this.columnCube_FilterEnabled;
                }
            }
            
            public global::System.Data.DataColumn Translate_SQLColumn {
                get {
                    return this.columnTranslate_SQL;
                }
            }
            
            public global::System.Data.DataColumn Cube_AxisEnabledColumn {
                get {
                    return this.columnCube_AxisEnabled;
                }
            }
            
            public global::System.Data.DataColumn ExternalColumn {
                get {
                    return this.columnExternal;
                }
            }
            
            public global::System.Data.DataColumn NotFilledCodeColumn {
                get {
                    return this.columnNotFilledCode;
                }
            }
            
            public global::System.Data.DataColumn DataColumn {
                get {
                    return this.columnData;
                }
            }
            
            public global::System.Data.DataColumn CondensedShortNameColumn {
                get {
                    return this.columnCondensedShortName;
                }
            }
            
            public global::System.Data.DataColumn DeactiveColumn {
                get {
                    return this.columnDeactive;
                }
            }
            
            public global::System.Data.DataColumn External_NameColumn {
                get {
                    return this.columnExternal_Name;
                }
            }
            
            public global::System.Data.DataColumn GroupTypeColumn {
                get {
                    return this.columnGroupType;
                }
            }
            
            public global::System.Data.DataColumn LongNameColumn {
                get {
                    return this.columnLongName;
                }
            }
            
            public global::System.Data.DataColumn ParentNameColumn {
                get {
                    return this.columnParentName;
                }
            }
            
            public global::System.Data.DataColumn Standard_NameColumn {
                get {
                    return this.columnStandard_Name;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public dtCubeChampRow this[int index] {
                get {
                    return ((dtCubeChampRow)(this.Rows[index]));
                }
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class dtCubeChampRow : global::System.Data.DataRow {
            
            private dtCubeChampDataTable tabledtCubeChamp;
            
            internal dtCubeChampRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledtCubeChamp = ((dtCubeChampDataTable)(this.Table));
            }
            
            public string FieldName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.FieldNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'FieldName\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.FieldNameColumn] = value;
                }
            }
            
            public string List_LongName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.List_LongNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'List_LongName\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.List_LongNameColumn] = value;
                }
            }
            
            public string ShortName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.ShortNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ShortName\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.ShortNameColumn] = value;
                }
            }
            
            public string GroupName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.GroupNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'GroupName\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.GroupNameColumn] = value;
                }
            }
            
            public short List_Width {
                get {
                    try {
                        return ((short)(this[this.tabledtCubeChamp.List_WidthColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'List_Width\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.List_WidthColumn] = value;
                }
            }
            
            public bool List_SumVisible {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeChamp.List_SumVisibleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'List_SumVisible\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.List_SumVisibleColumn] = value;
                }
            }
            
            public string DisplayParent {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.DisplayParentColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'DisplayParent\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.DisplayParentColumn] = value;
                }
            }
            
            public bool List_GridEnabled {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeChamp.List_GridEnabledColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'List_GridEnabled\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.List_GridEnabledColumn] = value;
                }
            }
            
            public byte Cube_CatDigits {
                get {
                    try {
                        return ((byte)(this[this.tabledtCubeChamp.Cube_CatDigitsColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Cube_CatDigits\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.Cube_CatDigitsColumn] = value;
                }
            }
            
            public byte List_DecimalDigits {
                get {
                    try {
                        return ((byte)(this[this.tabledtCubeChamp.List_DecimalDigitsColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'List_DecimalDigits\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.List_DecimalDigitsColumn] = value;
                }
            }
            
            public short Cube_MeasureStyle {
                get {
                    try {
                        return ((short)(this[this.tabledtCubeChamp.Cube_MeasureStyleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Cube_MeasureStyle\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.Cube_MeasureStyleColumn] = value;
                }
            }
            
            public string Cube_Operat {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.Cube_OperatColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Cube_Operat\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.Cube_OperatColumn] = value;
                }
            }
            
            public string Cube_OperandA {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.Cube_OperandAColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Cube_OperandA\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.Cube_OperandAColumn] = value;
                }
            }
            
            public string Cube_OperandB {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.Cube_OperandBColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Cube_OperandB\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.Cube_OperandBColumn] = value;
                }
            }
            
            public string Cube_Expression {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.Cube_ExpressionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Cube_Expression\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.Cube_ExpressionColumn] = value;
                }
            }
            
            public short List_Id_Style {
                get {
                    try {
                        return ((short)(this[this.tabledtCubeChamp.List_Id_StyleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'List_Id_Style\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.List_Id_StyleColumn] = value;
                }
            }
            
            public short Cube_CatStyle {
                get {
                    try {
                        return ((short)(this[this.tabledtCubeChamp.Cube_CatStyleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Cube_CatStyle\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.Cube_CatStyleColumn] = value;
                }
            }
            
            public short Cube_Colorization {
                get {
                    try {
                        return ((short)(this[this.tabledtCubeChamp.Cube_ColorizationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Cube_Colorization\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.Cube_ColorizationColumn] = value;
                }
            }
            
            public string Cube_DisplayFieldName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.Cube_DisplayFieldNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Cube_DisplayFieldName\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.Cube_DisplayFieldNameColumn] = value;
                }
            }
            
            public string Cube_LongName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.Cube_LongNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Cube_LongName\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.Cube_LongNameColumn] = value;
                }
            }
            
            public short Cube_Axis {
                get {
                    try {
                        return ((short)(this[this.tabledtCubeChamp.Cube_AxisColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Cube_Axis\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.Cube_AxisColumn] = value;
                }
            }
            
            public string TextTrue {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.TextTrueColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'TextTrue\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.TextTrueColumn] = value;
                }
            }
            
            public string TextFalse {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.TextFalseColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'TextFalse\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.TextFalseColumn] = value;
                }
            }
            
            public string HS_SQLSelect {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.HS_SQLSelectColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'HS_SQLSelect\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.HS_SQLSelectColumn] = value;
                }
            }
            
            public string HS_SQLGroupBy {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.HS_SQLGroupByColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'HS_SQLGroupBy\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.HS_SQLGroupByColumn] = value;
                }
            }
            
            public string HS_SQLJoin {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.HS_SQLJoinColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'HS_SQLJoin\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.HS_SQLJoinColumn] = value;
                }
            }
            
            public bool List_Field {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeChamp.List_FieldColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'List_Field\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.List_FieldColumn] = value;
                }
            }
            
            public bool List_FilterEnabled {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeChamp.List_FilterEnabledColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'List_FilterEnabled\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.List_FilterEnabledColumn] = value;
                }
            }
            
            public string Cube_SQLSelect {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.Cube_SQLSelectColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Cube_SQLSelect\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.Cube_SQLSelectColumn] = value;
                }
            }
            
            public string List_SQLSelect {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.List_SQLSelectColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'List_SQLSelect\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.List_SQLSelectColumn] = value;
                }
            }
            
            public short DisplayTableId {
                get {
                    try {
                        return ((short)(this[this.tabledtCubeChamp.DisplayTableIdColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'DisplayTableId\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.DisplayTableIdColumn] = value;
                }
            }
            
            public short JoinTableId {
                get {
                    try {
                        return ((short)(this[this.tabledtCubeChamp.JoinTableIdColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'JoinTableId\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.JoinTableIdColumn] = value;
                }
            }
            
            public bool MayBeEmpty {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeChamp.MayBeEmptyColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'MayBeEmpty\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.MayBeEmptyColumn] = value;
                }
            }
            
            public string DisplayColumn {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.DisplayColumnColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'DisplayColumn\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.DisplayColumnColumn] = value;
                }
            }
            
            public string Display {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.DisplayColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Display\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.DisplayColumn] = value;
                }
            }
            
            public string JoinAlias {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.JoinAliasColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'JoinAlias\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.JoinAliasColumn] = value;
                }
            }
            
            public string Cube_ParentFieldName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.Cube_ParentFieldNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Cube_ParentFieldName\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.Cube_ParentFieldNameColumn] = value;
                }
            }
            
            public string BoolFieldName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.BoolFieldNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'BoolFieldName\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.BoolFieldNameColumn] = value;
                }
            }
            
            public string TextNull {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.TextNullColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'TextNull\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.TextNullColumn] = value;
                }
            }
            
            public string CodColumn {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.CodColumnColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'CodColumn\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.CodColumnColumn] = value;
                }
            }
            
            public string Cod {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.CodColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Cod\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.CodColumn] = value;
                }
            }
            
            public sbyte Cube_DecimalDigits {
                get {
                    try {
                        return ((sbyte)(this[this.tabledtCubeChamp.Cube_DecimalDigitsColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Cube_DecimalDigits\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.Cube_DecimalDigitsColumn] = value;
                }
            }
            
            public string Typ_Generique {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.Typ_GeneriqueColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Typ_Generique\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.Typ_GeneriqueColumn] = value;
                }
            }
            
            public string CodParent {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.CodParentColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'CodParent\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.CodParentColumn] = value;
                }
            }
            
            public short Cube_Width {
                get {
                    try {
                        return ((short)(this[this.tabledtCubeChamp.Cube_WidthColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Cube_Width\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.Cube_WidthColumn] = value;
                }
            }
            
            public int Position {
                get {
                    try {
                        return ((int)(this[this.tabledtCubeChamp.PositionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Position\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.PositionColumn] = value;
                }
            }
            
            public string List_HeaderText {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.List_HeaderTextColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'List_HeaderText\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.List_HeaderTextColumn] = value;
                }
            }
            
            public string RacineCle {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.RacineCleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'RacineCle\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.RacineCleColumn] = value;
                }
            }
            
            public short Consolidation {
                get {
                    try {
                        return ((short)(this[this.tabledtCubeChamp.ConsolidationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Consolidation\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.ConsolidationColumn] = value;
                }
            }
            
            public bool Standard {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeChamp.StandardColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Standard\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.StandardColumn] = value;
                }
            }
            
            public string DisplayAlias {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.DisplayAliasColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'DisplayAlias\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.DisplayAliasColumn] = value;
                }
            }
            
            public string Cube_DisplaySQLSelect {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.Cube_DisplaySQLSelectColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Cube_DisplaySQLSelect\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.Cube_DisplaySQLSelectColumn] = value;
                }
            }
            
            public bool List_InDisplayTable {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeChamp.List_InDisplayTableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'List_InDisplayTable\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.List_InDisplayTableColumn] = value;
                }
            }
            
            public bool Confidentiel {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeChamp.ConfidentielColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Confidentiel\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.ConfidentielColumn] = value;
                }
            }
            
            public bool Cube_FilterEnabled {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeChamp.Cube_FilterEnabledColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Cube_FilterEnabled\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.Cube_FilterEnabledColumn] = value;
                }
            }
            
            public bool Translate_SQL {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeChamp.Translate_SQLColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Translate_SQL\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.Translate_SQLColumn] = value;
                }
            }
            
            public bool Cube_AxisEnabled {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeChamp.Cube_AxisEnabledColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Cube_AxisEnabled\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.Cube_AxisEnabledColumn] = value;
                }
            }
            
            public bool External {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeChamp.ExternalColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'External\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.ExternalColumn] = value;
                }
            }
            
            public string NotFilledCode {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.NotFilledCodeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'NotFilledCode\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.NotFilledCodeColumn] = value;
                }
            }
            
            public string Data {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.DataColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Data\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.DataColumn] = value;
                }
            }
            
            public string CondensedShortName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.CondensedShortNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'CondensedShortName\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.CondensedShortNameColumn] = value;
                }
            }
            
            public string Deactive {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.DeactiveColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Deactive\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.DeactiveColumn] = value;
                }
            }
            
            public string External_Name {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.External_NameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'External_Name\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.External_NameColumn] = value;
                }
            }
            
            public string GroupType {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.GroupTypeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'GroupType\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.GroupTypeColumn] = value;
                }
            }
            
            public string LongName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.LongNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'LongName\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.LongNameColumn] = value;
                }
            }
            
            public string ParentName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.ParentNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ParentName\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.ParentNameColumn] = value;
                }
            }
            
            public string Standard_Name {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeChamp.Standard_NameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Standard_Name\' in table \'dtCubeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeChamp.Standard_NameColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class dtCubeChampRowChangeEvent : global::System.EventArgs {
            
            private dtCubeChampRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public dtCubeChampRowChangeEvent(dtCubeChampRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public dtCubeChampRow Row {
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
        public partial class dtCubeGroupeDataTable : global::System.Data.TypedTableBase<dtCubeGroupeRow> {
            
            private global::System.Data.DataColumn columnGroupName;
            
            private global::System.Data.DataColumn columnLongName;
            
            private global::System.Data.DataColumn columnParent;
            
            private global::System.Data.DataColumn columnParentName;
            
            private global::System.Data.DataColumn columnPosition;
            
            private global::System.Data.DataColumn columnStandard;
            
            public dtCubeGroupeDataTable() {
                this.TableName = "dtCubeGroupe";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn GroupNameColumn {
                get {
                    return this.columnGroupName;
                }
            }
            
            public global::System.Data.DataColumn LongNameColumn {
                get {
                    return this.columnLongName;
                }
            }
            
            public global::System.Data.DataColumn ParentColumn {
                get {
                    return this.columnParent;
                }
            }
            
            public global::System.Data.DataColumn ParentNameColumn {
                get {
                    return this.columnParentName;
                }
            }
            
            public global::System.Data.DataColumn PositionColumn {
                get {
                    return this.columnPosition;
                }
            }
            
            public global::System.Data.DataColumn StandardColumn {
                get {
                    return this.columnStandard;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public dtCubeGroupeRow this[int index] {
                get {
                    return ((dtCubeGroupeRow)(this.Rows[index]));
                }
            }
            
            public void AdddtCubeGroupeRow(dtCubeGroupeRow row) {
                this.Rows.Add(row);
            }
            
            public dtCubeGroupeRow NewdtCubeGroupeRow() {
                return ((dtCubeGroupeRow)(this.NewRow()));
            }
            
            public dtCubeGroupeRow FindByGroupName(string GroupName) {
                return ((dtCubeGroupeRow)(this.Rows.Find(new object[] {
                            GroupName})));
            }
            
            public override global::System.Data.DataTable Clone() {
                dtCubeGroupeDataTable cln = ((dtCubeGroupeDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new dtCubeGroupeDataTable();
            }
            
            internal void InitVars() {
                this.columnGroupName = base.Columns["GroupName"];
                this.columnLongName = base.Columns["LongName"];
                this.columnParent = base.Columns["Parent"];
                this.columnParentName = base.Columns["ParentName"];
                this.columnPosition = base.Columns["Position"];
                this.columnStandard = base.Columns["Standard"];
            }
            
            private void InitClass() {
                this.columnGroupName = new global::System.Data.DataColumn("GroupName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnGroupName);
                this.columnLongName = new global::System.Data.DataColumn("LongName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnLongName);
                this.columnParent = new global::System.Data.DataColumn("Parent", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnParent);
                this.columnParentName = new global::System.Data.DataColumn("ParentName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnParentName);
                this.columnPosition = new global::System.Data.DataColumn("Position", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPosition);
                this.columnStandard = new global::System.Data.DataColumn("Standard", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnStandard);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnGroupName}, true));
                this.columnGroupName.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new dtCubeGroupeRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(dtCubeGroupeRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class dtCubeGroupeRow : global::System.Data.DataRow {
            
            private dtCubeGroupeDataTable tabledtCubeGroupe;
            
            internal dtCubeGroupeRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledtCubeGroupe = ((dtCubeGroupeDataTable)(this.Table));
            }
            
            public string GroupName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeGroupe.GroupNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'GroupName\' in table \'dtCubeGroupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeGroupe.GroupNameColumn] = value;
                }
            }
            
            public string LongName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeGroupe.LongNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'LongName\' in table \'dtCubeGroupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeGroupe.LongNameColumn] = value;
                }
            }
            
            public string Parent {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeGroupe.ParentColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Parent\' in table \'dtCubeGroupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeGroupe.ParentColumn] = value;
                }
            }
            
            public string ParentName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeGroupe.ParentNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ParentName\' in table \'dtCubeGroupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeGroupe.ParentNameColumn] = value;
                }
            }
            
            public int Position {
                get {
                    try {
                        return ((int)(this[this.tabledtCubeGroupe.PositionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Position\' in table \'dtCubeGroupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeGroupe.PositionColumn] = value;
                }
            }
            
            public bool Standard {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeGroupe.StandardColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Standard\' in table \'dtCubeGroupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeGroupe.StandardColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class dtCubeGroupeRowChangeEvent : global::System.EventArgs {
            
            private dtCubeGroupeRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public dtCubeGroupeRowChangeEvent(dtCubeGroupeRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public dtCubeGroupeRow Row {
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
        public partial class dtCubeInfoDataTable : global::System.Data.TypedTableBase<dtCubeInfoRow> {
            
            private global::System.Data.DataColumn columnTitreReport;
            
            private global::System.Data.DataColumn columnTitreCube;
            
            private global::System.Data.DataColumn columnDef_Measure_FieldName;
            
            private global::System.Data.DataColumn columnDef_Time_FieldName;
            
            private global::System.Data.DataColumn columnList_Sort_FieldName1;
            
            private global::System.Data.DataColumn columnList_Sort_FieldName2;
            
            private global::System.Data.DataColumn columnList_Sort_FieldName3;
            
            private global::System.Data.DataColumn columnList_Break_FieldName;
            
            private global::System.Data.DataColumn columnAbreviation;
            
            private global::System.Data.DataColumn columnTypeCube;
            
            private global::System.Data.DataColumn columnIdTableCube;
            
            private global::System.Data.DataColumn columnNomCube;
            
            private global::System.Data.DataColumn columnTypeCubeParent;
            
            private global::System.Data.DataColumn columnAbreviationTableCube;
            
            private global::System.Data.DataColumn columnPrimaryKeyTableCube;
            
            private global::System.Data.DataColumn columnNomTableCube;
            
            private global::System.Data.DataColumn columnNomCourtCube;
            
            private global::System.Data.DataColumn columnDepuisTablesCRM;
            
            private global::System.Data.DataColumn columnSuffixeMesureERP;
            
            private global::System.Data.DataColumn columnValuesArray;
            
            private dtCubeInfoRowChangeEventHandler dtCubeInfoRowChangedHandler;
            
            private dtCubeInfoRowChangeEventHandler dtCubeInfoRowDeletingHandler;
            
            private dtCubeInfoRowChangeEventHandler dtCubeInfoRowDeletedHandler;
            
            public dtCubeInfoDataTable() {
                this.TableName = "dtCubeInfo";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn TitreReportColumn {
                get {
                    return this.columnTitreReport;
                }
            }
            
            public global::System.Data.DataColumn TitreCubeColumn {
                get {
                    return this.columnTitreCube;
                }
            }
            
            public global::System.Data.DataColumn Def_Measure_FieldNameColumn {
                get {
                    return this.columnDef_Measure_FieldName;
                }
            }
            
            public global::System.Data.DataColumn Def_Time_FieldNameColumn {
                get {
                    return this.columnDef_Time_FieldName;
                }
            }
            
            public global::System.Data.DataColumn List_Sort_FieldName1Column {
                get {
                    return this.columnList_Sort_FieldName1;
                }
            }
            
            public global::System.Data.DataColumn List_Sort_FieldName2Column {
                get {
                    return this.columnList_Sort_FieldName2;
                }
            }
            
            public global::System.Data.DataColumn List_Sort_FieldName3Column {
                get {
                    return this.columnList_Sort_FieldName3;
                }
            }
            
            public global::System.Data.DataColumn List_Break_FieldNameColumn {
                get {
                    return this.columnList_Break_FieldName;
                }
            }
            
            public global::System.Data.DataColumn AbreviationColumn {
                get {
                    return this.columnAbreviation;
                }
            }
            
            public global::System.Data.DataColumn TypeCubeColumn {
                get {
                    return this.columnTypeCube;
                }
            }
            
            public global::System.Data.DataColumn IdTableCubeColumn {
                get {
                    return this.columnIdTableCube;
                }
            }
            
            public global::System.Data.DataColumn NomCubeColumn {
                get {
                    return this.columnNomCube;
                }
            }
            
            public global::System.Data.DataColumn TypeCubeParentColumn {
                get {
                    return this.columnTypeCubeParent;
                }
            }
            
            public global::System.Data.DataColumn AbreviationTableCubeColumn {
                get {
                    return this.columnAbreviationTableCube;
                }
            }
            
            public global::System.Data.DataColumn PrimaryKeyTableCubeColumn {
                get {
                    return this.columnPrimaryKeyTableCube;
                }
            }
            
            public global::System.Data.DataColumn NomTableCubeColumn {
                get {
                    return this.columnNomTableCube;
                }
            }
            
            public global::System.Data.DataColumn NomCourtCubeColumn {
                get {
                    return this.columnNomCourtCube;
                }
            }
            
            public global::System.Data.DataColumn DepuisTablesCRMColumn {
                get {
                    return this.columnDepuisTablesCRM;
                }
            }
            
            public global::System.Data.DataColumn SuffixeMesureERPColumn {
                get {
                    return this.columnSuffixeMesureERP;
                }
            }
            
            public global::System.Data.DataColumn ValuesArrayColumn {
                get {
                    return this.columnValuesArray;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public dtCubeInfoRow this[int index] {
                get {
                    return ((dtCubeInfoRow)(this.Rows[index]));
                }
            }
            
            public dtCubeInfoRow NewdtCubeInfoRow() {
                return ((dtCubeInfoRow)(this.NewRow()));
            }
            
            private void InitClass() {
                this.columnTitreReport = new global::System.Data.DataColumn("TitreReport", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTitreReport);
                this.columnTitreCube = new global::System.Data.DataColumn("TitreCube", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTitreCube);
                this.columnDef_Measure_FieldName = new global::System.Data.DataColumn("Def_Measure_FieldName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDef_Measure_FieldName);
                this.columnDef_Time_FieldName = new global::System.Data.DataColumn("Def_Time_FieldName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDef_Time_FieldName);
                this.columnList_Sort_FieldName1 = new global::System.Data.DataColumn("List_Sort_FieldName1", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnList_Sort_FieldName1);
                this.columnList_Sort_FieldName2 = new global::System.Data.DataColumn("List_Sort_FieldName2", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnList_Sort_FieldName2);
                this.columnList_Sort_FieldName3 = new global::System.Data.DataColumn("List_Sort_FieldName3", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnList_Sort_FieldName3);
                this.columnList_Break_FieldName = new global::System.Data.DataColumn("List_Break_FieldName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnList_Break_FieldName);
                this.columnAbreviation = new global::System.Data.DataColumn("Abreviation", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnAbreviation);
                this.columnTypeCube = new global::System.Data.DataColumn("TypeCube", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTypeCube);
                this.columnIdTableCube = new global::System.Data.DataColumn("IdTableCube", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnIdTableCube);
                this.columnNomCube = new global::System.Data.DataColumn("NomCube", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnNomCube);
                this.columnTypeCubeParent = new global::System.Data.DataColumn("TypeCubeParent", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTypeCubeParent);
                this.columnAbreviationTableCube = new global::System.Data.DataColumn("AbreviationTableCube", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnAbreviationTableCube);
                this.columnPrimaryKeyTableCube = new global::System.Data.DataColumn("PrimaryKeyTableCube", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPrimaryKeyTableCube);
                this.columnNomTableCube = new global::System.Data.DataColumn("NomTableCube", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnNomTableCube);
                this.columnNomCourtCube = new global::System.Data.DataColumn("NomCourtCube", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnNomCourtCube);
                this.columnDepuisTablesCRM = new global::System.Data.DataColumn("DepuisTablesCRM", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDepuisTablesCRM);
                this.columnSuffixeMesureERP = new global::System.Data.DataColumn("SuffixeMesureERP", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSuffixeMesureERP);
                this.columnValuesArray = new global::System.Data.DataColumn("ValuesArray", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnValuesArray);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnTypeCube}, true));
                this.columnTypeCube.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new dtCubeInfoRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(dtCubeInfoRow);
            }
            
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.dtCubeInfoRowChangedHandler != null)) {
                    this.dtCubeInfoRowChangedHandler(this, new dtCubeInfoRowChangeEvent(((dtCubeInfoRow)(e.Row)), e.Action));
                }
            }
            
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.dtCubeInfoRowDeletingHandler != null)) {
                    this.dtCubeInfoRowDeletingHandler(this, new dtCubeInfoRowChangeEvent(((dtCubeInfoRow)(e.Row)), e.Action));
                }
            }
            
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.dtCubeInfoRowDeletedHandler != null)) {
                    this.dtCubeInfoRowDeletedHandler(this, new dtCubeInfoRowChangeEvent(((dtCubeInfoRow)(e.Row)), e.Action));
                }
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class dtCubeInfoRow : global::System.Data.DataRow {
            
            private dtCubeInfoDataTable tabledtCubeInfo;
            
            internal dtCubeInfoRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledtCubeInfo = ((dtCubeInfoDataTable)(this.Table));
            }
            
            public string TitreReport {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeInfo.TitreReportColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'TitreReport\' in table \'dtCubeInfo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeInfo.TitreReportColumn] = value;
                }
            }
            
            public string TitreCube {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeInfo.TitreCubeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'TitreCube\' in table \'dtCubeInfo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeInfo.TitreCubeColumn] = value;
                }
            }
            
            public string Def_Measure_FieldName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeInfo.Def_Measure_FieldNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Def_Measure_FieldName\' in table \'dtCubeInfo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeInfo.Def_Measure_FieldNameColumn] = value;
                }
            }
            
            public string Def_Time_FieldName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeInfo.Def_Time_FieldNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Def_Time_FieldName\' in table \'dtCubeInfo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeInfo.Def_Time_FieldNameColumn] = value;
                }
            }
            
            public string List_Sort_FieldName1 {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeInfo.List_Sort_FieldName1Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'List_Sort_FieldName1\' in table \'dtCubeInfo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeInfo.List_Sort_FieldName1Column] = value;
                }
            }
            
            public string List_Sort_FieldName2 {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeInfo.List_Sort_FieldName2Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'List_Sort_FieldName2\' in table \'dtCubeInfo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeInfo.List_Sort_FieldName2Column] = value;
                }
            }
            
            public string List_Sort_FieldName3 {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeInfo.List_Sort_FieldName3Column]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'List_Sort_FieldName3\' in table \'dtCubeInfo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeInfo.List_Sort_FieldName3Column] = value;
                }
            }
            
            public string List_Break_FieldName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeInfo.List_Break_FieldNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'List_Break_FieldName\' in table \'dtCubeInfo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeInfo.List_Break_FieldNameColumn] = value;
                }
            }
            
            public string Abreviation {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeInfo.AbreviationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Abreviation\' in table \'dtCubeInfo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeInfo.AbreviationColumn] = value;
                }
            }
            
            public short TypeCube {
                get {
                    try {
                        return ((short)(this[this.tabledtCubeInfo.TypeCubeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'TypeCube\' in table \'dtCubeInfo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeInfo.TypeCubeColumn] = value;
                }
            }
            
            public short IdTableCube {
                get {
                    try {
                        return ((short)(this[this.tabledtCubeInfo.IdTableCubeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'IdTableCube\' in table \'dtCubeInfo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeInfo.IdTableCubeColumn] = value;
                }
            }
            
            public string NomCube {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeInfo.NomCubeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'NomCube\' in table \'dtCubeInfo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeInfo.NomCubeColumn] = value;
                }
            }
            
            public short TypeCubeParent {
                get {
                    try {
                        return ((short)(this[this.tabledtCubeInfo.TypeCubeParentColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'TypeCubeParent\' in table \'dtCubeInfo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeInfo.TypeCubeParentColumn] = value;
                }
            }
            
            public string AbreviationTableCube {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeInfo.AbreviationTableCubeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'AbreviationTableCube\' in table \'dtCubeInfo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeInfo.AbreviationTableCubeColumn] = value;
                }
            }
            
            public string PrimaryKeyTableCube {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeInfo.PrimaryKeyTableCubeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'PrimaryKeyTableCube\' in table \'dtCubeInfo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeInfo.PrimaryKeyTableCubeColumn] = value;
                }
            }
            
            public string NomTableCube {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeInfo.NomTableCubeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'NomTableCube\' in table \'dtCubeInfo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeInfo.NomTableCubeColumn] = value;
                }
            }
            
            public string NomCourtCube {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeInfo.NomCourtCubeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'NomCourtCube\' in table \'dtCubeInfo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeInfo.NomCourtCubeColumn] = value;
                }
            }
            
            public bool DepuisTablesCRM {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeInfo.DepuisTablesCRMColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'DepuisTablesCRM\' in table \'dtCubeInfo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeInfo.DepuisTablesCRMColumn] = value;
                }
            }
            
            public string SuffixeMesureERP {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeInfo.SuffixeMesureERPColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'SuffixeMesureERP\' in table \'dtCubeInfo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeInfo.SuffixeMesureERPColumn] = value;
                }
            }
            
            public string ValuesArray {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeInfo.ValuesArrayColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ValuesArray\' in table \'dtCubeInfo\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeInfo.ValuesArrayColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class dtCubeInfoRowChangeEvent : global::System.EventArgs {
            
            private dtCubeInfoRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public dtCubeInfoRowChangeEvent(dtCubeInfoRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public dtCubeInfoRow Row {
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
        public partial class dtExternalPushDataTable : global::System.Data.TypedTableBase<dtExternalPushRow> {

            private global::System.Data.DataColumn columnFieldName;

            public global::System.Data.DataColumn FieldNameColumn {
                get {
                    return this.columnFieldName;
                }
            }
            
            public dtExternalPushDataTable() {
                this.TableName = "dtExternalPush";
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
            
            public dtExternalPushRow this[int index] {
                get {
                    return ((dtExternalPushRow)(this.Rows[index]));
                }
            }
            
            public void AdddtExternalPushRow(dtExternalPushRow row) {
                this.Rows.Add(row);
            }
            
            public dtExternalPushRow NewdtExternalPushRow() {
                return ((dtExternalPushRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                dtExternalPushDataTable cln = ((dtExternalPushDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new dtExternalPushDataTable();
            }
            
            internal void InitVars() {
                this.columnFieldName = base.Columns["FieldName"];
            }
            
            private void InitClass() {
                this.columnFieldName = new global::System.Data.DataColumn("FieldName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFieldName);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new dtExternalPushRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(dtExternalPushRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class dtExternalPushRow : global::System.Data.DataRow {

            public string FieldName {
                get {
                    try {
                        return ((string)(this[this.tabledtExternalPush.FieldNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'FieldName\' in table \'dtExternalPush\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtExternalPush.FieldNameColumn] = value;
                }
            }
            
            private dtExternalPushDataTable tabledtExternalPush;
            
            internal dtExternalPushRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledtExternalPush = ((dtExternalPushDataTable)(this.Table));
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class dtExternalPushRowChangeEvent : global::System.EventArgs {
            
            private dtExternalPushRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public dtExternalPushRowChangeEvent(dtExternalPushRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public dtExternalPushRow Row {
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
        public partial class dtListColumnsDataTable : global::System.Data.TypedTableBase<dtListColumnsRow> {

            private global::System.Data.DataColumn columnFieldName;

            public global::System.Data.DataColumn FieldNameColumn {
                get {
                    return this.columnFieldName;
                }
            }

            private global::System.Data.DataColumn columnDisplay_Order;

            public global::System.Data.DataColumn Display_OrderColumn {
                get {
                    return this.columnDisplay_Order;
                }
            }
            
            public dtListColumnsDataTable() {
                this.TableName = "dtListColumns";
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
            
            public dtListColumnsRow this[int index] {
                get {
                    return ((dtListColumnsRow)(this.Rows[index]));
                }
            }
            
            public void AdddtListColumnsRow(dtListColumnsRow row) {
                this.Rows.Add(row);
            }
            
            public dtListColumnsRow NewdtListColumnsRow() {
                return ((dtListColumnsRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                dtListColumnsDataTable cln = ((dtListColumnsDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new dtListColumnsDataTable();
            }
            
            internal void InitVars() {
                this.columnFieldName = base.Columns["FieldName"];
                this.columnDisplay_Order = base.Columns["Display_Order"];
            }
            
            private void InitClass() {
                this.columnFieldName = new global::System.Data.DataColumn("FieldName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFieldName);
                this.columnDisplay_Order = new global::System.Data.DataColumn("Display_Order", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDisplay_Order);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new dtListColumnsRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(dtListColumnsRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class dtListColumnsRow : global::System.Data.DataRow {

            public string FieldName {
                get {
                    try {
                        return ((string)(this[this.tabledtListColumns.FieldNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'FieldName\' in table \'dtListColumns\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListColumns.FieldNameColumn] = value;
                }
            }

            public int Display_Order {
                get {
                    try {
                        return ((int)(this[this.tabledtListColumns.Display_OrderColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Display_Order\' in table \'dtListColumns\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListColumns.Display_OrderColumn] = value;
                }
            }
            
            private dtListColumnsDataTable tabledtListColumns;
            
            internal dtListColumnsRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledtListColumns = ((dtListColumnsDataTable)(this.Table));
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class dtListColumnsRowChangeEvent : global::System.EventArgs {
            
            private dtListColumnsRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public dtListColumnsRowChangeEvent(dtListColumnsRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public dtListColumnsRow Row {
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
