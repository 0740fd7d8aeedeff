#pragma warning disable 1591
// Generated from the parts' uses of dsListeConfig.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsListeConfig")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsListeConfig : global::System.Data.DataSet {
        
        private dtListeChampDataTable tabledtListeChamp;
        
        private dtListeGroupeDataTable tabledtListeGroupe;
        
        public dsListeConfig() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public dtListeChampDataTable dtListeChamp {
            get {
                return this.tabledtListeChamp;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public dtListeGroupeDataTable dtListeGroupe {
            get {
                return this.tabledtListeGroupe;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsListeConfig cln = ((dsListeConfig)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tabledtListeChamp = ((dtListeChampDataTable)(base.Tables["dtListeChamp"]));
            if ((this.tabledtListeChamp != null)) {
                this.tabledtListeChamp.InitVars();
            }
            this.tabledtListeGroupe = ((dtListeGroupeDataTable)(base.Tables["dtListeGroupe"]));
            if ((this.tabledtListeGroupe != null)) {
                this.tabledtListeGroupe.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsListeConfig";
            this.EnforceConstraints = true;
            this.tabledtListeChamp = new dtListeChampDataTable();
            base.Tables.Add(this.tabledtListeChamp);
            this.tabledtListeGroupe = new dtListeGroupeDataTable();
            base.Tables.Add(this.tabledtListeGroupe);
        }
        
        public delegate void dtListeChampRowChangeEventHandler(object sender, dtListeChampRowChangeEvent e);
        
        public delegate void dtListeGroupeRowChangeEventHandler(object sender, dtListeGroupeRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class dtListeChampDataTable : global::System.Data.TypedTableBase<dtListeChampRow> {
            
            private global::System.Data.DataColumn columnChecked;
            
            private global::System.Data.DataColumn columnCodColumn;
            
            private global::System.Data.DataColumn columnCodParent;
            
            private global::System.Data.DataColumn columnColumnCast;
            
            private global::System.Data.DataColumn columnColumnName;
            
            private global::System.Data.DataColumn columnDateTimeKind;
            
            private global::System.Data.DataColumn columnDecimalDigits;
            
            private global::System.Data.DataColumn columnExpression;
            
            private global::System.Data.DataColumn columnFieldName;
            
            private global::System.Data.DataColumn columnFilterEnabled;
            
            private global::System.Data.DataColumn columnFilterText;
            
            private global::System.Data.DataColumn columnGridEnabled;
            
            private global::System.Data.DataColumn columnGroupName;
            
            private global::System.Data.DataColumn columnHeaderText;
            
            private global::System.Data.DataColumn columnId_Meta_List;
            
            private global::System.Data.DataColumn columnIsCubeTableField;
            
            private global::System.Data.DataColumn columnJoinColumn;
            
            private global::System.Data.DataColumn columnJoinParent;
            
            private global::System.Data.DataColumn columnJoinTable;
            
            private global::System.Data.DataColumn columnLongName;
            
            private global::System.Data.DataColumn columnNum_Champ;
            
            private global::System.Data.DataColumn columnOperandA;
            
            private global::System.Data.DataColumn columnOperandB;
            
            private global::System.Data.DataColumn columnOperat;
            
            private global::System.Data.DataColumn columnOrder;
            
            private global::System.Data.DataColumn columnPickerPosition;
            
            private global::System.Data.DataColumn columnRequired;
            
            private global::System.Data.DataColumn columnSQLFalse;
            
            private global::System.Data.DataColumn columnSQLSelect;
            
            private global::System.Data.DataColumn columnSQLTrue;
            
            private global::System.Data.DataColumn columnSumVisible;
            
            private global::System.Data.DataColumn columnTableAlias;
            
            private global::System.Data.DataColumn columnTyp_Generique;
            
            private global::System.Data.DataColumn columnWidth;
            
            private global::System.Data.DataColumn columnid_Style;
            
            public dtListeChampDataTable() {
                this.TableName = "dtListeChamp";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn CheckedColumn {
                get {
                    return this.columnChecked;
                }
            }
            
            public global::System.Data.DataColumn CodColumnColumn {
                get {
                    return this.columnCodColumn;
                }
            }
            
            public global::System.Data.DataColumn CodParentColumn {
                get {
                    return this.columnCodParent;
                }
            }
            
            public global::System.Data.DataColumn ColumnCastColumn {
                get {
                    return this.columnColumnCast;
                }
            }
            
            public global::System.Data.DataColumn ColumnNameColumn {
                get {
                    return this.columnColumnName;
                }
            }
            
            public global::System.Data.DataColumn DateTimeKindColumn {
                get {
                    return this.columnDateTimeKind;
                }
            }
            
            public global::System.Data.DataColumn DecimalDigitsColumn {
                get {
                    return this.columnDecimalDigits;
                }
            }
            
            public global::System.Data.DataColumn ExpressionColumn {
                get {
                    return this.columnExpression;
                }
            }
            
            public global::System.Data.DataColumn FieldNameColumn {
                get {
                    return this.columnFieldName;
                }
            }
            
            public global::System.Data.DataColumn FilterEnabledColumn {
                get {
                    return this.columnFilterEnabled;
                }
            }
            
            public global::System.Data.DataColumn FilterTextColumn {
                get {
                    return this.columnFilterText;
                }
            }
            
            public global::System.Data.DataColumn GridEnabledColumn {
                get {
                    return this.columnGridEnabled;
                }
            }
            
            public global::System.Data.DataColumn GroupNameColumn {
                get {
                    return this.columnGroupName;
                }
            }
            
            public global::System.Data.DataColumn HeaderTextColumn {
                get {
                    return this.columnHeaderText;
                }
            }
            
            public global::System.Data.DataColumn Id_Meta_ListColumn {
                get {
                    return this.columnId_Meta_List;
                }
            }
            
            public global::System.Data.DataColumn IsCubeTableFieldColumn {
                get {
                    return this.columnIsCubeTableField;
                }
            }
            
            public global::System.Data.DataColumn JoinColumnColumn {
                get {
                    return this.columnJoinColumn;
                }
            }
            
            public global::System.Data.DataColumn JoinParentColumn {
                get {
                    return this.columnJoinParent;
                }
            }
            
            public global::System.Data.DataColumn JoinTableColumn {
                get {
                    return this.columnJoinTable;
                }
            }
            
            public global::System.Data.DataColumn LongNameColumn {
                get {
                    return this.columnLongName;
                }
            }
            
            public global::System.Data.DataColumn Num_ChampColumn {
                get {
                    return this.columnNum_Champ;
                }
            }
            
            public global::System.Data.DataColumn OperandAColumn {
                get {
                    return this.columnOperandA;
                }
            }
            
            public global::System.Data.DataColumn OperandBColumn {
                get {
                    return this.columnOperandB;
                }
            }
            
            public global::System.Data.DataColumn OperatColumn {
                get {
                    return this.columnOperat;
                }
            }
            
            public global::System.Data.DataColumn OrderColumn {
                get {
                    return this.columnOrder;
                }
            }
            
            public global::System.Data.DataColumn PickerPositionColumn {
                get {
                    return this.columnPickerPosition;
                }
            }
            
            public global::System.Data.DataColumn RequiredColumn {
                get {
                    return this.columnRequired;
                }
            }
            
            public global::System.Data.DataColumn SQLFalseColumn {
                get {
                    return this.columnSQLFalse;
                }
            }
            
            public global::System.Data.DataColumn SQLSelectColumn {
                get {
                    return this.columnSQLSelect;
                }
            }
            
            public global::System.Data.DataColumn SQLTrueColumn {
                get {
                    return this.columnSQLTrue;
                }
            }
            
            public global::System.Data.DataColumn SumVisibleColumn {
                get {
                    return this.columnSumVisible;
                }
            }
            
            public global::System.Data.DataColumn TableAliasColumn {
                get {
                    return this.columnTableAlias;
                }
            }
            
            public global::System.Data.DataColumn Typ_GeneriqueColumn {
                get {
                    return this.columnTyp_Generique;
                }
            }
            
            public global::System.Data.DataColumn WidthColumn {
                get {
                    return this.columnWidth;
                }
            }
            
            public global::System.Data.DataColumn id_StyleColumn {
                get {
                    return this.columnid_Style;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public dtListeChampRow this[int index] {
                get {
                    return ((dtListeChampRow)(this.Rows[index]));
                }
            }
            
            public void AdddtListeChampRow(dtListeChampRow row) {
                this.Rows.Add(row);
            }
            
            public dtListeChampRow NewdtListeChampRow() {
                return ((dtListeChampRow)(this.NewRow()));
            }
            
            public dtListeChampRow FindByFieldName(string FieldName) {
                return ((dtListeChampRow)(this.Rows.Find(new object[] {
                            FieldName})));
            }
            
            public override global::System.Data.DataTable Clone() {
                dtListeChampDataTable cln = ((dtListeChampDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new dtListeChampDataTable();
            }
            
            internal void InitVars() {
                this.columnChecked = base.Columns["Checked"];
                this.columnCodColumn = base.Columns["CodColumn"];
                this.columnCodParent = base.Columns["CodParent"];
                this.columnColumnCast = base.Columns["ColumnCast"];
                this.columnColumnName = base.Columns["ColumnName"];
                this.columnDateTimeKind = base.Columns["DateTimeKind"];
                this.columnDecimalDigits = base.Columns["DecimalDigits"];
                this.columnExpression = base.Columns["Expression"];
                this.columnFieldName = base.Columns["FieldName"];
                this.columnFilterEnabled = base.Columns["FilterEnabled"];
                this.columnFilterText = base.Columns["FilterText"];
                this.columnGridEnabled = base.Columns["GridEnabled"];
                this.columnGroupName = base.Columns["GroupName"];
                this.columnHeaderText = base.Columns["HeaderText"];
                this.columnId_Meta_List = base.Columns["Id_Meta_List"];
                this.columnIsCubeTableField = base.Columns["IsCubeTableField"];
                this.columnJoinColumn = base.Columns["JoinColumn"];
                this.columnJoinParent = base.Columns["JoinParent"];
                this.columnJoinTable = base.Columns["JoinTable"];
                this.columnLongName = base.Columns["LongName"];
                this.columnNum_Champ = base.Columns["Num_Champ"];
                this.columnOperandA = base.Columns["OperandA"];
                this.columnOperandB = base.Columns["OperandB"];
                this.columnOperat = base.Columns["Operat"];
                this.columnOrder = base.Columns["Order"];
                this.columnPickerPosition = base.Columns["PickerPosition"];
                this.columnRequired = base.Columns["Required"];
                this.columnSQLFalse = base.Columns["SQLFalse"];
                this.columnSQLSelect = base.Columns["SQLSelect"];
                this.columnSQLTrue = base.Columns["SQLTrue"];
                this.columnSumVisible = base.Columns["SumVisible"];
                this.columnTableAlias = base.Columns["TableAlias"];
                this.columnTyp_Generique = base.Columns["Typ_Generique"];
                this.columnWidth = base.Columns["Width"];
                this.columnid_Style = base.Columns["id_Style"];
            }
            
            private void InitClass() {
                this.columnChecked = new global::System.Data.DataColumn("Checked", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnChecked);
                this.columnCodColumn = new global::System.Data.DataColumn("CodColumn", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCodColumn);
                this.columnCodParent = new global::System.Data.DataColumn("CodParent", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCodParent);
                this.columnColumnCast = new global::System.Data.DataColumn("ColumnCast", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnColumnCast);
                this.columnColumnName = new global::System.Data.DataColumn("ColumnName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnColumnName);
                this.columnDateTimeKind = new global::System.Data.DataColumn("DateTimeKind", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDateTimeKind);
                this.columnDecimalDigits = new global::System.Data.DataColumn("DecimalDigits", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDecimalDigits);
                this.columnExpression = new global::System.Data.DataColumn("Expression", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnExpression);
                this.columnFieldName = new global::System.Data.DataColumn("FieldName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFieldName);
                this.columnFilterEnabled = new global::System.Data.DataColumn("FilterEnabled", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFilterEnabled);
                this.columnFilterText = new global::System.Data.DataColumn("FilterText", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFilterText);
                this.columnGridEnabled = new global::System.Data.DataColumn("GridEnabled", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnGridEnabled);
                this.columnGroupName = new global::System.Data.DataColumn("GroupName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnGroupName);
                this.columnHeaderText = new global::System.Data.DataColumn("HeaderText", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnHeaderText);
                this.columnId_Meta_List = new global::System.Data.DataColumn("Id_Meta_List", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnId_Meta_List);
                this.columnIsCubeTableField = new global::System.Data.DataColumn("IsCubeTableField", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnIsCubeTableField);
                this.columnJoinColumn = new global::System.Data.DataColumn("JoinColumn", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnJoinColumn);
                this.columnJoinParent = new global::System.Data.DataColumn("JoinParent", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnJoinParent);
                this.columnJoinTable = new global::System.Data.DataColumn("JoinTable", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnJoinTable);
                this.columnLongName = new global::System.Data.DataColumn("LongName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnLongName);
                this.columnNum_Champ = new global::System.Data.DataColumn("Num_Champ", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnNum_Champ);
                this.columnOperandA = new global::System.Data.DataColumn("OperandA", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOperandA);
                this.columnOperandB = new global::System.Data.DataColumn("OperandB", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOperandB);
                this.columnOperat = new global::System.Data.DataColumn("Operat", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOperat);
                this.columnOrder = new global::System.Data.DataColumn("Order", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOrder);
                this.columnPickerPosition = new global::System.Data.DataColumn("PickerPosition", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPickerPosition);
                this.columnRequired = new global::System.Data.DataColumn("Required", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnRequired);
                this.columnSQLFalse = new global::System.Data.DataColumn("SQLFalse", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSQLFalse);
                this.columnSQLSelect = new global::System.Data.DataColumn("SQLSelect", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSQLSelect);
                this.columnSQLTrue = new global::System.Data.DataColumn("SQLTrue", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSQLTrue);
                this.columnSumVisible = new global::System.Data.DataColumn("SumVisible", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSumVisible);
                this.columnTableAlias = new global::System.Data.DataColumn("TableAlias", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTableAlias);
                this.columnTyp_Generique = new global::System.Data.DataColumn("Typ_Generique", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTyp_Generique);
                this.columnWidth = new global::System.Data.DataColumn("Width", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnWidth);
                this.columnid_Style = new global::System.Data.DataColumn("id_Style", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_Style);
                base.Columns.Add(new global::System.Data.DataColumn("Fixe", typeof(bool)) { DefaultValue = false });
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnFieldName}, true));
                this.columnFieldName.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new dtListeChampRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(dtListeChampRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class dtListeChampRow : global::System.Data.DataRow {
            
            private dtListeChampDataTable tabledtListeChamp;
            
            internal dtListeChampRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledtListeChamp = ((dtListeChampDataTable)(this.Table));
            }
            
            public bool Checked {
                get {
                    try {
                        return ((bool)(this[this.tabledtListeChamp.CheckedColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Checked\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.CheckedColumn] = value;
                }
            }
            
            public string CodColumn {
                get {
                    try {
                        return ((string)(this[this.tabledtListeChamp.CodColumnColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'CodColumn\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.CodColumnColumn] = value;
                }
            }
            
            public string CodParent {
                get {
                    try {
                        return ((string)(this[this.tabledtListeChamp.CodParentColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'CodParent\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.CodParentColumn] = value;
                }
            }
            
            public bool ColumnCast {
                get {
                    try {
                        return ((bool)(this[this.tabledtListeChamp.ColumnCastColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ColumnCast\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.ColumnCastColumn] = value;
                }
            }
            
            public string ColumnName {
                get {
                    try {
                        return ((string)(this[this.tabledtListeChamp.ColumnNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ColumnName\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.ColumnNameColumn] = value;
                }
            }
            
            public int DateTimeKind {
                get {
                    try {
                        return ((int)(this[this.tabledtListeChamp.DateTimeKindColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'DateTimeKind\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.DateTimeKindColumn] = value;
                }
            }
            
            public int DecimalDigits {
                get {
                    try {
                        return ((int)(this[this.tabledtListeChamp.DecimalDigitsColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'DecimalDigits\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.DecimalDigitsColumn] = value;
                }
            }
            
            public string Expression {
                get {
                    try {
                        return ((string)(this[this.tabledtListeChamp.ExpressionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Expression\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.ExpressionColumn] = value;
                }
            }
            
            public string FieldName {
                get {
                    try {
                        return ((string)(this[this.tabledtListeChamp.FieldNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'FieldName\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.FieldNameColumn] = value;
                }
            }
            
            public bool FilterEnabled {
                get {
                    try {
                        return ((bool)(this[this.tabledtListeChamp.FilterEnabledColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'FilterEnabled\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.FilterEnabledColumn] = value;
                }
            }
            
            public string FilterText {
                get {
                    try {
                        return ((string)(this[this.tabledtListeChamp.FilterTextColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'FilterText\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.FilterTextColumn] = value;
                }
            }
            
            public bool GridEnabled {
                get {
                    try {
                        return ((bool)(this[this.tabledtListeChamp.GridEnabledColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'GridEnabled\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.GridEnabledColumn] = value;
                }
            }
            
            public string GroupName {
                get {
                    try {
                        return ((string)(this[this.tabledtListeChamp.GroupNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'GroupName\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.GroupNameColumn] = value;
                }
            }
            
            public string HeaderText {
                get {
                    try {
                        return ((string)(this[this.tabledtListeChamp.HeaderTextColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'HeaderText\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.HeaderTextColumn] = value;
                }
            }
            
            public int Id_Meta_List {
                get {
                    try {
                        return ((int)(this[this.tabledtListeChamp.Id_Meta_ListColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Id_Meta_List\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.Id_Meta_ListColumn] = value;
                }
            }
            
            public bool IsCubeTableField {
                get {
                    try {
                        return ((bool)(this[this.tabledtListeChamp.IsCubeTableFieldColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'IsCubeTableField\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.IsCubeTableFieldColumn] = value;
                }
            }
            
            public string JoinColumn {
                get {
                    try {
                        return ((string)(this[this.tabledtListeChamp.JoinColumnColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'JoinColumn\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.JoinColumnColumn] = value;
                }
            }
            
            public string JoinParent {
                get {
                    try {
                        return ((string)(this[this.tabledtListeChamp.JoinParentColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'JoinParent\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.JoinParentColumn] = value;
                }
            }
            
            public string JoinTable {
                get {
                    try {
                        return ((string)(this[this.tabledtListeChamp.JoinTableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'JoinTable\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.JoinTableColumn] = value;
                }
            }
            
            public string LongName {
                get {
                    try {
                        return ((string)(this[this.tabledtListeChamp.LongNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'LongName\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.LongNameColumn] = value;
                }
            }
            
            public int Num_Champ {
                get {
                    try {
                        return ((int)(this[this.tabledtListeChamp.Num_ChampColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Num_Champ\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.Num_ChampColumn] = value;
                }
            }
            
            public string OperandA {
                get {
                    try {
                        return ((string)(this[this.tabledtListeChamp.OperandAColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'OperandA\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.OperandAColumn] = value;
                }
            }
            
            public string OperandB {
                get {
                    try {
                        return ((string)(this[this.tabledtListeChamp.OperandBColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'OperandB\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.OperandBColumn] = value;
                }
            }
            
            public string Operat {
                get {
                    try {
                        return ((string)(this[this.tabledtListeChamp.OperatColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Operat\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.OperatColumn] = value;
                }
            }
            
            public int Order {
                get {
                    try {
                        return ((int)(this[this.tabledtListeChamp.OrderColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Order\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.OrderColumn] = value;
                }
            }
            
            public int PickerPosition {
                get {
                    try {
                        return ((int)(this[this.tabledtListeChamp.PickerPositionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'PickerPosition\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.PickerPositionColumn] = value;
                }
            }
            
            public bool Required {
                get {
                    try {
                        return ((bool)(this[this.tabledtListeChamp.RequiredColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Required\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.RequiredColumn] = value;
                }
            }
            
            public string SQLFalse {
                get {
                    try {
                        return ((string)(this[this.tabledtListeChamp.SQLFalseColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'SQLFalse\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.SQLFalseColumn] = value;
                }
            }
            
            public string SQLSelect {
                get {
                    try {
                        return ((string)(this[this.tabledtListeChamp.SQLSelectColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'SQLSelect\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.SQLSelectColumn] = value;
                }
            }
            
            public string SQLTrue {
                get {
                    try {
                        return ((string)(this[this.tabledtListeChamp.SQLTrueColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'SQLTrue\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.SQLTrueColumn] = value;
                }
            }
            
            public bool SumVisible {
                get {
                    try {
                        return ((bool)(this[this.tabledtListeChamp.SumVisibleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'SumVisible\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.SumVisibleColumn] = value;
                }
            }
            
            public string TableAlias {
                get {
                    try {
                        return ((string)(this[this.tabledtListeChamp.TableAliasColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'TableAlias\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.TableAliasColumn] = value;
                }
            }
            
            public string Typ_Generique {
                get {
                    try {
                        return ((string)(this[this.tabledtListeChamp.Typ_GeneriqueColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Typ_Generique\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.Typ_GeneriqueColumn] = value;
                }
            }
            
            public int Width {
                get {
                    try {
                        return ((int)(this[this.tabledtListeChamp.WidthColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Width\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.WidthColumn] = value;
                }
            }
            
            public short id_Style {
                get {
                    try {
                        return ((short)(this[this.tabledtListeChamp.id_StyleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_Style\' in table \'dtListeChamp\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeChamp.id_StyleColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class dtListeChampRowChangeEvent : global::System.EventArgs {
            
            private dtListeChampRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public dtListeChampRowChangeEvent(dtListeChampRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public dtListeChampRow Row {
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
        public partial class dtListeGroupeDataTable : global::System.Data.TypedTableBase<dtListeGroupeRow> {
            
            private global::System.Data.DataColumn columnGroupName;
            
            private global::System.Data.DataColumn columnLongName;
            
            private global::System.Data.DataColumn columnParentName;
            
            private global::System.Data.DataColumn columnPosition;
            
            public dtListeGroupeDataTable() {
                this.TableName = "dtListeGroupe";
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
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public dtListeGroupeRow this[int index] {
                get {
                    return ((dtListeGroupeRow)(this.Rows[index]));
                }
            }
            
            public void AdddtListeGroupeRow(dtListeGroupeRow row) {
                this.Rows.Add(row);
            }
            
            public dtListeGroupeRow NewdtListeGroupeRow() {
                return ((dtListeGroupeRow)(this.NewRow()));
            }
            
            public dtListeGroupeRow FindByGroupName(string GroupName) {
                return ((dtListeGroupeRow)(this.Rows.Find(new object[] {
                            GroupName})));
            }
            
            public override global::System.Data.DataTable Clone() {
                dtListeGroupeDataTable cln = ((dtListeGroupeDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new dtListeGroupeDataTable();
            }
            
            internal void InitVars() {
                this.columnGroupName = base.Columns["GroupName"];
                this.columnLongName = base.Columns["LongName"];
                this.columnParentName = base.Columns["ParentName"];
                this.columnPosition = base.Columns["Position"];
            }
            
            private void InitClass() {
                this.columnGroupName = new global::System.Data.DataColumn("GroupName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnGroupName);
                this.columnLongName = new global::System.Data.DataColumn("LongName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnLongName);
                this.columnParentName = new global::System.Data.DataColumn("ParentName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnParentName);
                this.columnPosition = new global::System.Data.DataColumn("Position", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPosition);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnGroupName}, true));
                this.columnGroupName.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new dtListeGroupeRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(dtListeGroupeRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class dtListeGroupeRow : global::System.Data.DataRow {
            
            private dtListeGroupeDataTable tabledtListeGroupe;
            
            internal dtListeGroupeRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledtListeGroupe = ((dtListeGroupeDataTable)(this.Table));
            }
            
            public string GroupName {
                get {
                    try {
                        return ((string)(this[this.tabledtListeGroupe.GroupNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'GroupName\' in table \'dtListeGroupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeGroupe.GroupNameColumn] = value;
                }
            }
            
            public string LongName {
                get {
                    try {
                        return ((string)(this[this.tabledtListeGroupe.LongNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'LongName\' in table \'dtListeGroupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeGroupe.LongNameColumn] = value;
                }
            }
            
            public string ParentName {
                get {
                    try {
                        return ((string)(this[this.tabledtListeGroupe.ParentNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ParentName\' in table \'dtListeGroupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeGroupe.ParentNameColumn] = value;
                }
            }
            
            public int Position {
                get {
                    try {
                        return ((int)(this[this.tabledtListeGroupe.PositionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Position\' in table \'dtListeGroupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtListeGroupe.PositionColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class dtListeGroupeRowChangeEvent : global::System.EventArgs {
            
            private dtListeGroupeRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public dtListeGroupeRowChangeEvent(dtListeGroupeRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public dtListeGroupeRow Row {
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
