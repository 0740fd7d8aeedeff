#pragma warning disable 1591
// Generated from the parts' uses of dsCubeConfig.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsCubeConfig")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsCubeConfig : global::System.Data.DataSet {
        
        private dtCubeAxeTemporelDataTable tabledtCubeAxeTemporel;
        
        private dtCubeCategorieDataTable tabledtCubeCategorie;
        
        private dtCubeConsolidationDataTable tabledtCubeConsolidation;
        
        private dtCubeMesureDataTable tabledtCubeMesure;
        
        private dtCubeMesureSelectDataTable tabledtCubeMesureSelect;
        
        private dtCubeZoomDataTable tabledtCubeZoom;
        
        public dsCubeConfig() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public dtCubeAxeTemporelDataTable dtCubeAxeTemporel {
            get {
                return this.tabledtCubeAxeTemporel;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public dtCubeCategorieDataTable dtCubeCategorie {
            get {
                return this.tabledtCubeCategorie;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public dtCubeConsolidationDataTable dtCubeConsolidation {
            get {
                return this.tabledtCubeConsolidation;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public dtCubeMesureDataTable dtCubeMesure {
            get {
                return this.tabledtCubeMesure;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public dtCubeMesureSelectDataTable dtCubeMesureSelect {
            get {
                return this.tabledtCubeMesureSelect;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public dtCubeZoomDataTable dtCubeZoom {
            get {
                return this.tabledtCubeZoom;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsCubeConfig cln = ((dsCubeConfig)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tabledtCubeAxeTemporel = ((dtCubeAxeTemporelDataTable)(base.Tables["dtCubeAxeTemporel"]));
            if ((this.tabledtCubeAxeTemporel != null)) {
                this.tabledtCubeAxeTemporel.InitVars();
            }
            this.tabledtCubeCategorie = ((dtCubeCategorieDataTable)(base.Tables["dtCubeCategorie"]));
            if ((this.tabledtCubeCategorie != null)) {
                this.tabledtCubeCategorie.InitVars();
            }
            this.tabledtCubeConsolidation = ((dtCubeConsolidationDataTable)(base.Tables["dtCubeConsolidation"]));
            if ((this.tabledtCubeConsolidation != null)) {
                this.tabledtCubeConsolidation.InitVars();
            }
            this.tabledtCubeMesure = ((dtCubeMesureDataTable)(base.Tables["dtCubeMesure"]));
            if ((this.tabledtCubeMesure != null)) {
                this.tabledtCubeMesure.InitVars();
            }
            this.tabledtCubeMesureSelect = ((dtCubeMesureSelectDataTable)(base.Tables["dtCubeMesureSelect"]));
            if ((this.tabledtCubeMesureSelect != null)) {
                this.tabledtCubeMesureSelect.InitVars();
            }
            this.tabledtCubeZoom = ((dtCubeZoomDataTable)(base.Tables["dtCubeZoom"]));
            if ((this.tabledtCubeZoom != null)) {
                this.tabledtCubeZoom.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsCubeConfig";
            this.EnforceConstraints = true;
            this.tabledtCubeAxeTemporel = new dtCubeAxeTemporelDataTable();
            base.Tables.Add(this.tabledtCubeAxeTemporel);
            this.tabledtCubeCategorie = new dtCubeCategorieDataTable();
            base.Tables.Add(this.tabledtCubeCategorie);
            this.tabledtCubeConsolidation = new dtCubeConsolidationDataTable();
            base.Tables.Add(this.tabledtCubeConsolidation);
            this.tabledtCubeMesure = new dtCubeMesureDataTable();
            base.Tables.Add(this.tabledtCubeMesure);
            this.tabledtCubeMesureSelect = new dtCubeMesureSelectDataTable();
            base.Tables.Add(this.tabledtCubeMesureSelect);
            this.tabledtCubeZoom = new dtCubeZoomDataTable();
            base.Tables.Add(this.tabledtCubeZoom);
        }
        
        public delegate void dtCubeAxeTemporelRowChangeEventHandler(object sender, dtCubeAxeTemporelRowChangeEvent e);
        
        public delegate void dtCubeCategorieRowChangeEventHandler(object sender, dtCubeCategorieRowChangeEvent e);
        
        public delegate void dtCubeConsolidationRowChangeEventHandler(object sender, dtCubeConsolidationRowChangeEvent e);
        
        public delegate void dtCubeMesureRowChangeEventHandler(object sender, dtCubeMesureRowChangeEvent e);
        
        public delegate void dtCubeMesureSelectRowChangeEventHandler(object sender, dtCubeMesureSelectRowChangeEvent e);
        
        public delegate void dtCubeZoomRowChangeEventHandler(object sender, dtCubeZoomRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class dtCubeAxeTemporelDataTable : global::System.Data.TypedTableBase<dtCubeAxeTemporelRow> {
            
            private global::System.Data.DataColumn columnDisplayName;
            
            private global::System.Data.DataColumn columnFieldName;
            
            private global::System.Data.DataColumn columnJoinAlias;
            
            public dtCubeAxeTemporelDataTable() {
                this.TableName = "dtCubeAxeTemporel";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn DisplayNameColumn {
                get {
                    return this.columnDisplayName;
                }
            }
            
            public global::System.Data.DataColumn FieldNameColumn {
                get {
                    return this.columnFieldName;
                }
            }
            
            public global::System.Data.DataColumn JoinAliasColumn {
                get {
                    return this.columnJoinAlias;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public dtCubeAxeTemporelRow this[int index] {
                get {
                    return ((dtCubeAxeTemporelRow)(this.Rows[index]));
                }
            }
            
            public void AdddtCubeAxeTemporelRow(dtCubeAxeTemporelRow row) {
                this.Rows.Add(row);
            }
            
            public dtCubeAxeTemporelRow NewdtCubeAxeTemporelRow() {
                return ((dtCubeAxeTemporelRow)(this.NewRow()));
            }
            
            public dtCubeAxeTemporelRow FindByFieldName(string FieldName) {
                return ((dtCubeAxeTemporelRow)(this.Rows.Find(new object[] {
                            FieldName})));
            }
            
            public override global::System.Data.DataTable Clone() {
                dtCubeAxeTemporelDataTable cln = ((dtCubeAxeTemporelDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new dtCubeAxeTemporelDataTable();
            }
            
            internal void InitVars() {
                this.columnDisplayName = base.Columns["DisplayName"];
                this.columnFieldName = base.Columns["FieldName"];
                this.columnJoinAlias = base.Columns["JoinAlias"];
            }
            
            private void InitClass() {
                this.columnDisplayName = new global::System.Data.DataColumn("DisplayName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDisplayName);
                this.columnFieldName = new global::System.Data.DataColumn("FieldName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFieldName);
                this.columnJoinAlias = new global::System.Data.DataColumn("JoinAlias", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnJoinAlias);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnFieldName}, true));
                this.columnFieldName.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new dtCubeAxeTemporelRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(dtCubeAxeTemporelRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class dtCubeAxeTemporelRow : global::System.Data.DataRow {
            
            private dtCubeAxeTemporelDataTable tabledtCubeAxeTemporel;
            
            internal dtCubeAxeTemporelRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledtCubeAxeTemporel = ((dtCubeAxeTemporelDataTable)(this.Table));
            }
            
            public string DisplayName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeAxeTemporel.DisplayNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'DisplayName\' in table \'dtCubeAxeTemporel\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeAxeTemporel.DisplayNameColumn] = value;
                }
            }
            
            public string FieldName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeAxeTemporel.FieldNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'FieldName\' in table \'dtCubeAxeTemporel\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeAxeTemporel.FieldNameColumn] = value;
                }
            }
            
            public string JoinAlias {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeAxeTemporel.JoinAliasColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'JoinAlias\' in table \'dtCubeAxeTemporel\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeAxeTemporel.JoinAliasColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class dtCubeAxeTemporelRowChangeEvent : global::System.EventArgs {
            
            private dtCubeAxeTemporelRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public dtCubeAxeTemporelRowChangeEvent(dtCubeAxeTemporelRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public dtCubeAxeTemporelRow Row {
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
        public partial class dtCubeCategorieDataTable : global::System.Data.TypedTableBase<dtCubeCategorieRow> {
            private global::System.Data.DataColumn columnColumnAxis;
            
            public global::System.Data.DataColumn ColumnAxisColumn {
                get {
                    return this.columnColumnAxis;
                }
            }
            
            
            private global::System.Data.DataColumn columnAutoFilterNew;
            
            private global::System.Data.DataColumn columnAutoFilterOld;
            
            private global::System.Data.DataColumn columnCodColumn;
            
            private global::System.Data.DataColumn columnColumnType;
            
            private global::System.Data.DataColumn columnDisplayAlias;
            
            private global::System.Data.DataColumn columnDisplayName;
            
            private global::System.Data.DataColumn columnDisplayTable;
            
            private global::System.Data.DataColumn columnFieldName;
            
            private global::System.Data.DataColumn columnFilterContainsOneValue;
            
            private global::System.Data.DataColumn columnFilterEnabled;
            
            private global::System.Data.DataColumn columnGroupName;
            
            private global::System.Data.DataColumn columnIsFilterable;
            
            private global::System.Data.DataColumn columnIsFiltered;
            
            private global::System.Data.DataColumn columnIsZoomable;
            
            private global::System.Data.DataColumn columnJoinAlias;
            
            private global::System.Data.DataColumn columnJoinParent;
            
            private global::System.Data.DataColumn columnLongName;
            
            private global::System.Data.DataColumn columnParentFieldName;
            
            private global::System.Data.DataColumn columnPosition;
            
            private global::System.Data.DataColumn columnRowAxis;
            
            private global::System.Data.DataColumn columnSQLSelect;
            
            private global::System.Data.DataColumn columnTitleDisplay;
            
            private global::System.Data.DataColumn columnTyp_Generique;
            
            public dtCubeCategorieDataTable() {
                this.TableName = "dtCubeCategorie";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn AutoFilterNewColumn {
                get {
                    return this.columnAutoFilterNew;
                }
            }
            
            public global::System.Data.DataColumn AutoFilterOldColumn {
                get {
                    return this.columnAutoFilterOld;
                }
            }
            
            public global::System.Data.DataColumn CodColumnColumn {
                get {
                    return this.columnCodColumn;
                }
            }
            
            public global::System.Data.DataColumn ColumnTypeColumn {
                get {
                    return this.columnColumnType;
                }
            }
            
            public global::System.Data.DataColumn DisplayAliasColumn {
                get {
                    return this.columnDisplayAlias;
                }
            }
            
            public global::System.Data.DataColumn DisplayNameColumn {
                get {
                    return this.columnDisplayName;
                }
            }
            
            public global::System.Data.DataColumn DisplayTableColumn {
                get {
                    return this.columnDisplayTable;
                }
            }
            
            public global::System.Data.DataColumn FieldNameColumn {
                get {
                    return this.columnFieldName;
                }
            }
            
            public global::System.Data.DataColumn FilterContainsOneValueColumn {
                get {
                    return this.columnFilterContainsOneValue;
                }
            }
            
            public global::System.Data.DataColumn FilterEnabledColumn {
                get {
                    return this.columnFilterEnabled;
                }
            }
            
            public global::System.Data.DataColumn GroupNameColumn {
                get {
                    return this.columnGroupName;
                }
            }
            
            public global::System.Data.DataColumn IsFilterableColumn {
                get {
                    return this.columnIsFilterable;
                }
            }
            
            public global::System.Data.DataColumn IsFilteredColumn {
                get {
                    return this.columnIsFiltered;
                }
            }
            
            public global::System.Data.DataColumn IsZoomableColumn {
                get {
                    return this.columnIsZoomable;
                }
            }
            
            public global::System.Data.DataColumn JoinAliasColumn {
                get {
                    return this.columnJoinAlias;
                }
            }
            
            public global::System.Data.DataColumn JoinParentColumn {
                get {
                    return this.columnJoinParent;
                }
            }
            
            public global::System.Data.DataColumn LongNameColumn {
                get {
                    return this.columnLongName;
                }
            }
            
            public global::System.Data.DataColumn ParentFieldNameColumn {
                get {
                    return this.columnParentFieldName;
                }
            }
            
            public global::System.Data.DataColumn PositionColumn {
                get {
                    return this.columnPosition;
                }
            }
            
            public global::System.Data.DataColumn RowAxisColumn {
                get {
                    return this.columnRowAxis;
                }
            }
            
            public global::System.Data.DataColumn SQLSelectColumn {
                get {
                    return this.columnSQLSelect;
                }
            }
            
            public global::System.Data.DataColumn TitleDisplayColumn {
                get {
                    return this.columnTitleDisplay;
                }
            }
            
            public global::System.Data.DataColumn Typ_GeneriqueColumn {
                get {
                    return this.columnTyp_Generique;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public dtCubeCategorieRow this[int index] {
                get {
                    return ((dtCubeCategorieRow)(this.Rows[index]));
                }
            }
            
            public void AdddtCubeCategorieRow(dtCubeCategorieRow row) {
                this.Rows.Add(row);
            }
            
            public dtCubeCategorieRow NewdtCubeCategorieRow() {
                return ((dtCubeCategorieRow)(this.NewRow()));
            }
            
            public dtCubeCategorieRow FindByFieldName(string FieldName) {
                return ((dtCubeCategorieRow)(this.Rows.Find(new object[] {
                            FieldName})));
            }
            
            public override global::System.Data.DataTable Clone() {
                dtCubeCategorieDataTable cln = ((dtCubeCategorieDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new dtCubeCategorieDataTable();
            }
            
            internal void InitVars() {
                this.columnColumnAxis = base.Columns["ColumnAxis"];
                this.columnAutoFilterNew = base.Columns["AutoFilterNew"];
                this.columnAutoFilterOld = base.Columns["AutoFilterOld"];
                this.columnCodColumn = base.Columns["CodColumn"];
                this.columnColumnType = base.Columns["ColumnType"];
                this.columnDisplayAlias = base.Columns["DisplayAlias"];
                this.columnDisplayName = base.Columns["DisplayName"];
                this.columnDisplayTable = base.Columns["DisplayTable"];
                this.columnFieldName = base.Columns["FieldName"];
                this.columnFilterContainsOneValue = base.Columns["FilterContainsOneValue"];
                this.columnFilterEnabled = base.Columns["FilterEnabled"];
                this.columnGroupName = base.Columns["GroupName"];
                this.columnIsFilterable = base.Columns["IsFilterable"];
                this.columnIsFiltered = base.Columns["IsFiltered"];
                this.columnIsZoomable = base.Columns["IsZoomable"];
                this.columnJoinAlias = base.Columns["JoinAlias"];
                this.columnJoinParent = base.Columns["JoinParent"];
                this.columnLongName = base.Columns["LongName"];
                this.columnParentFieldName = base.Columns["ParentFieldName"];
                this.columnPosition = base.Columns["Position"];
                this.columnRowAxis = base.Columns["RowAxis"];
                this.columnSQLSelect = base.Columns["SQLSelect"];
                this.columnTitleDisplay = base.Columns["TitleDisplay"];
                this.columnTyp_Generique = base.Columns["Typ_Generique"];
            }
            
            private void InitClass() {
                this.columnColumnAxis = new global::System.Data.DataColumn("ColumnAxis", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnColumnAxis);
                this.columnColumnAxis.DefaultValue = true;
                this.columnAutoFilterNew = new global::System.Data.DataColumn("AutoFilterNew", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnAutoFilterNew);
                this.columnAutoFilterOld = new global::System.Data.DataColumn("AutoFilterOld", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnAutoFilterOld);
                this.columnCodColumn = new global::System.Data.DataColumn("CodColumn", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCodColumn);
                this.columnColumnType = new global::System.Data.DataColumn("ColumnType", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnColumnType);
                this.columnDisplayAlias = new global::System.Data.DataColumn("DisplayAlias", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDisplayAlias);
                this.columnDisplayName = new global::System.Data.DataColumn("DisplayName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDisplayName);
                this.columnDisplayTable = new global::System.Data.DataColumn("DisplayTable", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDisplayTable);
                this.columnFieldName = new global::System.Data.DataColumn("FieldName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFieldName);
                this.columnFilterContainsOneValue = new global::System.Data.DataColumn("FilterContainsOneValue", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFilterContainsOneValue);
                this.columnFilterEnabled = new global::System.Data.DataColumn("FilterEnabled", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFilterEnabled);
                this.columnGroupName = new global::System.Data.DataColumn("GroupName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnGroupName);
                this.columnIsFilterable = new global::System.Data.DataColumn("IsFilterable", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnIsFilterable);
                this.columnIsFiltered = new global::System.Data.DataColumn("IsFiltered", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnIsFiltered);
                this.columnIsZoomable = new global::System.Data.DataColumn("IsZoomable", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnIsZoomable);
                this.columnJoinAlias = new global::System.Data.DataColumn("JoinAlias", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnJoinAlias);
                this.columnJoinParent = new global::System.Data.DataColumn("JoinParent", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnJoinParent);
                this.columnLongName = new global::System.Data.DataColumn("LongName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnLongName);
                this.columnParentFieldName = new global::System.Data.DataColumn("ParentFieldName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnParentFieldName);
                this.columnPosition = new global::System.Data.DataColumn("Position", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPosition);
                this.columnRowAxis = new global::System.Data.DataColumn("RowAxis", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnRowAxis);
                this.columnRowAxis.DefaultValue = true;
                this.columnSQLSelect = new global::System.Data.DataColumn("SQLSelect", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSQLSelect);
                this.columnTitleDisplay = new global::System.Data.DataColumn("TitleDisplay", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTitleDisplay);
                this.columnTyp_Generique = new global::System.Data.DataColumn("Typ_Generique", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTyp_Generique);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnFieldName}, true));
                this.columnFieldName.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new dtCubeCategorieRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(dtCubeCategorieRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class dtCubeCategorieRow : global::System.Data.DataRow {
            public bool ColumnAxis {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeCategorie.ColumnAxisColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ColumnAxis\' in table \'dtCubeCategorie\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeCategorie.ColumnAxisColumn] = value;
                }
            }
            
            
            private dtCubeCategorieDataTable tabledtCubeCategorie;
            
            internal dtCubeCategorieRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledtCubeCategorie = ((dtCubeCategorieDataTable)(this.Table));
            }
            
            public string AutoFilterNew {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeCategorie.AutoFilterNewColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'AutoFilterNew\' in table \'dtCubeCategorie\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeCategorie.AutoFilterNewColumn] = value;
                }
            }
            
            public string AutoFilterOld {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeCategorie.AutoFilterOldColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'AutoFilterOld\' in table \'dtCubeCategorie\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeCategorie.AutoFilterOldColumn] = value;
                }
            }
            
            public string CodColumn {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeCategorie.CodColumnColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'CodColumn\' in table \'dtCubeCategorie\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeCategorie.CodColumnColumn] = value;
                }
            }
            
            public int ColumnType {
                get {
                    try {
                        return ((int)(this[this.tabledtCubeCategorie.ColumnTypeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ColumnType\' in table \'dtCubeCategorie\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeCategorie.ColumnTypeColumn] = value;
                }
            }
            
            public string DisplayAlias {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeCategorie.DisplayAliasColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'DisplayAlias\' in table \'dtCubeCategorie\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeCategorie.DisplayAliasColumn] = value;
                }
            }
            
            public string DisplayName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeCategorie.DisplayNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'DisplayName\' in table \'dtCubeCategorie\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeCategorie.DisplayNameColumn] = value;
                }
            }
            
            public string DisplayTable {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeCategorie.DisplayTableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'DisplayTable\' in table \'dtCubeCategorie\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeCategorie.DisplayTableColumn] = value;
                }
            }
            
            public string FieldName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeCategorie.FieldNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'FieldName\' in table \'dtCubeCategorie\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeCategorie.FieldNameColumn] = value;
                }
            }
            
            public bool FilterContainsOneValue {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeCategorie.FilterContainsOneValueColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'FilterContainsOneValue\' in table \'dtCubeCategorie\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeCategorie.FilterContainsOneValueColumn] = value;
                }
            }
            
            public string FilterEnabled {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeCategorie.FilterEnabledColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'FilterEnabled\' in table \'dtCubeCategorie\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeCategorie.FilterEnabledColumn] = value;
                }
            }
            
            public string GroupName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeCategorie.GroupNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'GroupName\' in table \'dtCubeCategorie\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeCategorie.GroupNameColumn] = value;
                }
            }
            
            public bool IsFilterable {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeCategorie.IsFilterableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'IsFilterable\' in table \'dtCubeCategorie\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeCategorie.IsFilterableColumn] = value;
                }
            }
            
            public bool IsFiltered {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeCategorie.IsFilteredColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'IsFiltered\' in table \'dtCubeCategorie\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeCategorie.IsFilteredColumn] = value;
                }
            }
            
            public bool IsZoomable {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeCategorie.IsZoomableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'IsZoomable\' in table \'dtCubeCategorie\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeCategorie.IsZoomableColumn] = value;
                }
            }
            
            public string JoinAlias {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeCategorie.JoinAliasColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'JoinAlias\' in table \'dtCubeCategorie\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeCategorie.JoinAliasColumn] = value;
                }
            }
            
            public string JoinParent {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeCategorie.JoinParentColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'JoinParent\' in table \'dtCubeCategorie\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeCategorie.JoinParentColumn] = value;
                }
            }
            
            public string LongName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeCategorie.LongNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'LongName\' in table \'dtCubeCategorie\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeCategorie.LongNameColumn] = value;
                }
            }
            
            public string ParentFieldName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeCategorie.ParentFieldNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ParentFieldName\' in table \'dtCubeCategorie\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeCategorie.ParentFieldNameColumn] = value;
                }
            }
            
            public int Position {
                get {
                    try {
                        return ((int)(this[this.tabledtCubeCategorie.PositionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Position\' in table \'dtCubeCategorie\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeCategorie.PositionColumn] = value;
                }
            }
            
            public bool RowAxis {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeCategorie.RowAxisColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'RowAxis\' in table \'dtCubeCategorie\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeCategorie.RowAxisColumn] = value;
                }
            }
            
            public string SQLSelect {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeCategorie.SQLSelectColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'SQLSelect\' in table \'dtCubeCategorie\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeCategorie.SQLSelectColumn] = value;
                }
            }
            
            public byte TitleDisplay {
                get {
                    try {
                        return ((byte)(this[this.tabledtCubeCategorie.TitleDisplayColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'TitleDisplay\' in table \'dtCubeCategorie\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeCategorie.TitleDisplayColumn] = value;
                }
            }
            
            public string Typ_Generique {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeCategorie.Typ_GeneriqueColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Typ_Generique\' in table \'dtCubeCategorie\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeCategorie.Typ_GeneriqueColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class dtCubeCategorieRowChangeEvent : global::System.EventArgs {
            
            private dtCubeCategorieRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public dtCubeCategorieRowChangeEvent(dtCubeCategorieRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public dtCubeCategorieRow Row {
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
        public partial class dtCubeConsolidationDataTable : global::System.Data.TypedTableBase<dtCubeConsolidationRow> {
            
            private global::System.Data.DataColumn columnCodColumn;
            
            private global::System.Data.DataColumn columnCodParentColumn;
            
            private global::System.Data.DataColumn columnConsolidation;
            
            private global::System.Data.DataColumn columnid_Table;
            
            public dtCubeConsolidationDataTable() {
                this.TableName = "dtCubeConsolidation";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn CodColumnColumn {
                get {
                    return this.columnCodColumn;
                }
            }
            
            public global::System.Data.DataColumn CodParentColumnColumn {
                get {
                    return this.columnCodParentColumn;
                }
            }
            
            public global::System.Data.DataColumn ConsolidationColumn {
                get {
                    return this.columnConsolidation;
                }
            }
            
            public global::System.Data.DataColumn id_TableColumn {
                get {
                    return this.columnid_Table;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public dtCubeConsolidationRow this[int index] {
                get {
                    return ((dtCubeConsolidationRow)(this.Rows[index]));
                }
            }
            
            public void AdddtCubeConsolidationRow(dtCubeConsolidationRow row) {
                this.Rows.Add(row);
            }
            
            public dtCubeConsolidationRow NewdtCubeConsolidationRow() {
                return ((dtCubeConsolidationRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                dtCubeConsolidationDataTable cln = ((dtCubeConsolidationDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new dtCubeConsolidationDataTable();
            }
            
            internal void InitVars() {
                this.columnCodColumn = base.Columns["CodColumn"];
                this.columnCodParentColumn = base.Columns["CodParentColumn"];
                this.columnConsolidation = base.Columns["Consolidation"];
                this.columnid_Table = base.Columns["id_Table"];
            }
            
            private void InitClass() {
                this.columnCodColumn = new global::System.Data.DataColumn("CodColumn", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCodColumn);
                this.columnCodParentColumn = new global::System.Data.DataColumn("CodParentColumn", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCodParentColumn);
                this.columnConsolidation = new global::System.Data.DataColumn("Consolidation", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnConsolidation);
                this.columnid_Table = new global::System.Data.DataColumn("id_Table", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_Table);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new dtCubeConsolidationRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(dtCubeConsolidationRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class dtCubeConsolidationRow : global::System.Data.DataRow {
            
            private dtCubeConsolidationDataTable tabledtCubeConsolidation;
            
            internal dtCubeConsolidationRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledtCubeConsolidation = ((dtCubeConsolidationDataTable)(this.Table));
            }
            
            public string CodColumn {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeConsolidation.CodColumnColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'CodColumn\' in table \'dtCubeConsolidation\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeConsolidation.CodColumnColumn] = value;
                }
            }
            
            public string CodParentColumn {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeConsolidation.CodParentColumnColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'CodParentColumn\' in table \'dtCubeConsolidation\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeConsolidation.CodParentColumnColumn] = value;
                }
            }
            
            public short Consolidation {
                get {
                    try {
                        return ((short)(this[this.tabledtCubeConsolidation.ConsolidationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Consolidation\' in table \'dtCubeConsolidation\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeConsolidation.ConsolidationColumn] = value;
                }
            }
            
            public short id_Table {
                get {
                    try {
                        return ((short)(this[this.tabledtCubeConsolidation.id_TableColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_Table\' in table \'dtCubeConsolidation\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeConsolidation.id_TableColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class dtCubeConsolidationRowChangeEvent : global::System.EventArgs {
            
            private dtCubeConsolidationRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public dtCubeConsolidationRowChangeEvent(dtCubeConsolidationRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public dtCubeConsolidationRow Row {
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
        public partial class dtCubeMesureDataTable : global::System.Data.TypedTableBase<dtCubeMesureRow> {

            private global::System.Data.DataColumn columnOperandA;

            public global::System.Data.DataColumn OperandAColumn {
                get {
                    return this.columnOperandA;
                }
            }

            private global::System.Data.DataColumn columnOperandB;

            public global::System.Data.DataColumn OperandBColumn {
                get {
                    return this.columnOperandB;
                }
            }
            
            private global::System.Data.DataColumn columnColorization;
            
            private global::System.Data.DataColumn columnCondensedLongName;
            
            private global::System.Data.DataColumn columnDecimalDigits;
            
            private global::System.Data.DataColumn columnExpression;
            
            private global::System.Data.DataColumn columnExternal;
            
            private global::System.Data.DataColumn columnFieldName;
            
            private global::System.Data.DataColumn columnGeneric;
            
            private global::System.Data.DataColumn columnGroupName;
            
            private global::System.Data.DataColumn columnLongName;
            
            private global::System.Data.DataColumn columnMeasureName;
            
            private global::System.Data.DataColumn columnOperandCumExists;
            
            private global::System.Data.DataColumn columnOperat;
            
            private global::System.Data.DataColumn columnParent;
            
            private global::System.Data.DataColumn columnPositionDispo;
            
            private global::System.Data.DataColumn columnSQLSelect;
            
            private global::System.Data.DataColumn columnSchemaLongName;
            
            private global::System.Data.DataColumn columnSchemaShortName;
            
            private global::System.Data.DataColumn columnStandard;
            
            private global::System.Data.DataColumn columnid_Style;
            
            public dtCubeMesureDataTable() {
                this.TableName = "dtCubeMesure";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn ColorizationColumn {
                get {
                    return this.columnColorization;
                }
            }
            
            public global::System.Data.DataColumn CondensedLongNameColumn {
                get {
                    return this.columnCondensedLongName;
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
            
            public global::System.Data.DataColumn ExternalColumn {
                get {
                    return this.columnExternal;
                }
            }
            
            public global::System.Data.DataColumn FieldNameColumn {
                get {
                    return this.columnFieldName;
                }
            }
            
            public global::System.Data.DataColumn GenericColumn {
                get {
                    return this.columnGeneric;
                }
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
            
            public global::System.Data.DataColumn MeasureNameColumn {
                get {
                    return this.columnMeasureName;
                }
            }
            
            public global::System.Data.DataColumn OperandCumExistsColumn {
                get {
                    return this.columnOperandCumExists;
                }
            }
            
            public global::System.Data.DataColumn OperatColumn {
                get {
                    return this.columnOperat;
                }
            }
            
            public global::System.Data.DataColumn ParentColumn {
                get {
                    return this.columnParent;
                }
            }
            
            public global::System.Data.DataColumn PositionDispoColumn {
                get {
                    return this.columnPositionDispo;
                }
            }
            
            public global::System.Data.DataColumn SQLSelectColumn {
                get {
                    return this.columnSQLSelect;
                }
            }
            
            public global::System.Data.DataColumn SchemaLongNameColumn {
                get {
                    return this.columnSchemaLongName;
                }
            }
            
            public global::System.Data.DataColumn SchemaShortNameColumn {
                get {
                    return this.columnSchemaShortName;
                }
            }
            
            public global::System.Data.DataColumn StandardColumn {
                get {
                    return this.columnStandard;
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
            
            public dtCubeMesureRow this[int index] {
                get {
                    return ((dtCubeMesureRow)(this.Rows[index]));
                }
            }
            
            public void AdddtCubeMesureRow(dtCubeMesureRow row) {
                this.Rows.Add(row);
            }
            
            public dtCubeMesureRow NewdtCubeMesureRow() {
                return ((dtCubeMesureRow)(this.NewRow()));
            }
            
            public dtCubeMesureRow FindByFieldName(string FieldName) {
                return ((dtCubeMesureRow)(this.Rows.Find(new object[] {
                            FieldName})));
            }
            
            public override global::System.Data.DataTable Clone() {
                dtCubeMesureDataTable cln = ((dtCubeMesureDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new dtCubeMesureDataTable();
            }
            
            internal void InitVars() {
                this.columnColorization = base.Columns["Colorization"];
                this.columnCondensedLongName = base.Columns["CondensedLongName"];
                this.columnDecimalDigits = base.Columns["DecimalDigits"];
                this.columnExpression = base.Columns["Expression"];
                this.columnExternal = base.Columns["External"];
                this.columnFieldName = base.Columns["FieldName"];
                this.columnGeneric = base.Columns["Generic"];
                this.columnGroupName = base.Columns["GroupName"];
                this.columnLongName = base.Columns["LongName"];
                this.columnMeasureName = base.Columns["MeasureName"];
                this.columnOperandCumExists = base.Columns["OperandCumExists"];
                this.columnOperat = base.Columns["Operat"];
                this.columnParent = base.Columns["Parent"];
                this.columnPositionDispo = base.Columns["PositionDispo"];
                this.columnSQLSelect = base.Columns["SQLSelect"];
                this.columnSchemaLongName = base.Columns["SchemaLongName"];
                this.columnSchemaShortName = base.Columns["SchemaShortName"];
                this.columnStandard = base.Columns["Standard"];
                this.columnid_Style = base.Columns["id_Style"];
                this.columnOperandA = base.Columns["OperandA"];
                this.columnOperandB = base.Columns["OperandB"];
            }
            
            private void InitClass() {
                this.columnColorization = new global::System.Data.DataColumn("Colorization", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnColorization);
                this.columnCondensedLongName = new global::System.Data.DataColumn("CondensedLongName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCondensedLongName);
                this.columnDecimalDigits = new global::System.Data.DataColumn("DecimalDigits", typeof(sbyte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDecimalDigits);
                this.columnExpression = new global::System.Data.DataColumn("Expression", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnExpression);
                this.columnExternal = new global::System.Data.DataColumn("External", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnExternal);
                this.columnFieldName = new global::System.Data.DataColumn("FieldName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFieldName);
                this.columnGeneric = new global::System.Data.DataColumn("Generic", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnGeneric);
                this.columnGroupName = new global::System.Data.DataColumn("GroupName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnGroupName);
                this.columnLongName = new global::System.Data.DataColumn("LongName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnLongName);
                this.columnMeasureName = new global::System.Data.DataColumn("MeasureName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnMeasureName);
                this.columnOperandCumExists = new global::System.Data.DataColumn("OperandCumExists", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOperandCumExists);
                this.columnOperat = new global::System.Data.DataColumn("Operat", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOperat);
                this.columnParent = new global::System.Data.DataColumn("Parent", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnParent);
                this.columnPositionDispo = new global::System.Data.DataColumn("PositionDispo", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPositionDispo);
                this.columnSQLSelect = new global::System.Data.DataColumn("SQLSelect", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSQLSelect);
                this.columnSchemaLongName = new global::System.Data.DataColumn("SchemaLongName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSchemaLongName);
                this.columnSchemaShortName = new global::System.Data.DataColumn("SchemaShortName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnSchemaShortName);
                this.columnStandard = new global::System.Data.DataColumn("Standard", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnStandard);
                this.columnid_Style = new global::System.Data.DataColumn("id_Style", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_Style);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnFieldName}, true));
                this.columnFieldName.AllowDBNull = false;
                this.columnOperandA = new global::System.Data.DataColumn("OperandA", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOperandA);
                this.columnOperandB = new global::System.Data.DataColumn("OperandB", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOperandB);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new dtCubeMesureRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(dtCubeMesureRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class dtCubeMesureRow : global::System.Data.DataRow {

            public string OperandA {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeMesure.OperandAColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'OperandA\' in table \'dtCubeMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesure.OperandAColumn] = value;
                }
            }

            public string OperandB {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeMesure.OperandBColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'OperandB\' in table \'dtCubeMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesure.OperandBColumn] = value;
                }
            }
            
            private dtCubeMesureDataTable tabledtCubeMesure;
            
            internal dtCubeMesureRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledtCubeMesure = ((dtCubeMesureDataTable)(this.Table));
            }
            
            public int Colorization {
                get {
                    try {
                        return ((int)(this[this.tabledtCubeMesure.ColorizationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Colorization\' in table \'dtCubeMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesure.ColorizationColumn] = value;
                }
            }
            
            public string CondensedLongName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeMesure.CondensedLongNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'CondensedLongName\' in table \'dtCubeMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesure.CondensedLongNameColumn] = value;
                }
            }
            
            public sbyte DecimalDigits {
                get {
                    try {
                        return ((sbyte)(this[this.tabledtCubeMesure.DecimalDigitsColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'DecimalDigits\' in table \'dtCubeMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesure.DecimalDigitsColumn] = value;
                }
            }
            
            public string Expression {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeMesure.ExpressionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Expression\' in table \'dtCubeMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesure.ExpressionColumn] = value;
                }
            }
            
            public bool External {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeMesure.ExternalColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'External\' in table \'dtCubeMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesure.ExternalColumn] = value;
                }
            }
            
            public string FieldName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeMesure.FieldNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'FieldName\' in table \'dtCubeMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesure.FieldNameColumn] = value;
                }
            }
            
            public bool Generic {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeMesure.GenericColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Generic\' in table \'dtCubeMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesure.GenericColumn] = value;
                }
            }
            
            public string GroupName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeMesure.GroupNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'GroupName\' in table \'dtCubeMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesure.GroupNameColumn] = value;
                }
            }
            
            public string LongName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeMesure.LongNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'LongName\' in table \'dtCubeMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesure.LongNameColumn] = value;
                }
            }
            
            public string MeasureName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeMesure.MeasureNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'MeasureName\' in table \'dtCubeMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesure.MeasureNameColumn] = value;
                }
            }
            
            public bool OperandCumExists {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeMesure.OperandCumExistsColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'OperandCumExists\' in table \'dtCubeMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesure.OperandCumExistsColumn] = value;
                }
            }
            
            public string Operat {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeMesure.OperatColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Operat\' in table \'dtCubeMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesure.OperatColumn] = value;
                }
            }
            
            public string Parent {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeMesure.ParentColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Parent\' in table \'dtCubeMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesure.ParentColumn] = value;
                }
            }
            
            public string PositionDispo {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeMesure.PositionDispoColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'PositionDispo\' in table \'dtCubeMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesure.PositionDispoColumn] = value;
                }
            }
            
            public string SQLSelect {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeMesure.SQLSelectColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'SQLSelect\' in table \'dtCubeMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesure.SQLSelectColumn] = value;
                }
            }
            
            public string SchemaLongName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeMesure.SchemaLongNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'SchemaLongName\' in table \'dtCubeMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesure.SchemaLongNameColumn] = value;
                }
            }
            
            public string SchemaShortName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeMesure.SchemaShortNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'SchemaShortName\' in table \'dtCubeMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesure.SchemaShortNameColumn] = value;
                }
            }
            
            public bool Standard {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeMesure.StandardColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Standard\' in table \'dtCubeMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesure.StandardColumn] = value;
                }
            }
            
            public short id_Style {
                get {
                    try {
                        return ((short)(this[this.tabledtCubeMesure.id_StyleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_Style\' in table \'dtCubeMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesure.id_StyleColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class dtCubeMesureRowChangeEvent : global::System.EventArgs {
            
            private dtCubeMesureRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public dtCubeMesureRowChangeEvent(dtCubeMesureRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public dtCubeMesureRow Row {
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
        public partial class dtCubeMesureSelectDataTable : global::System.Data.TypedTableBase<dtCubeMesureSelectRow> {
            
            private global::System.Data.DataColumn columnData;
            
            private global::System.Data.DataColumn columnIsCalc;
            
            public dtCubeMesureSelectDataTable() {
                this.TableName = "dtCubeMesureSelect";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn DataColumn {
                get {
                    return this.columnData;
                }
            }
            
            public global::System.Data.DataColumn CubeNameColumn {
                get {
                    return this.columnCubeName;
                }
            }
            
            public global::System.Data.DataColumn FieldName_GenColumn {
                get {
                    return this.columnFieldName_Gen;
                }
            }
            
            public global::System.Data.DataColumn FieldName_TypColumn {
                get {
                    return this.columnFieldName_Typ;
                }
            }
            
            public global::System.Data.DataColumn PositionColumn {
                get {
                    return this.columnPosition;
                }
            }
            
            public global::System.Data.DataColumn IsCalc_MainColumn {
                get {
                    return this.columnIsCalc_Main;
                }
            }
            
            public global::System.Data.DataColumn CubeName_OperandAColumn {
                get {
                    return this.columnCubeName_OperandA;
                }
            }
            
            public global::System.Data.DataColumn CubeName_OperandBColumn {
                get {
                    return this.columnCubeName_OperandB;
                }
            }
            
            public global::System.Data.DataColumn VisibleColumn {
                get {
                    return this.columnVisible;
                }
            }
            
            public global::System.Data.DataColumn IsCalc_TypColumn {
                get {
                    return this.columnIsCalc_Typ;
                }
            }
            
            public global::System.Data.DataColumn LongNameColumn {
                get {
                    return this.columnLongName;
                }
            }
            
            public global::System.Data.DataColumn IsSelectedInGraphColumn {
                get {
                    return this.columnIsSelectedInGraph;
                }
            }
            
            public global::System.Data.DataColumn id_StyleColumn {
                get {
                    return this.columnid_Style;
                }
            }
            
            public global::System.Data.DataColumn ExternalColumn {
                get {
                    return this.columnExternal;
                }
            }
            
            public global::System.Data.DataColumn ExternalDatamartColumn {
                get {
                    return this.columnExternalDatamart;
                }
            }
            
            public global::System.Data.DataColumn IsCalcColumn {
                get {
                    return this.columnIsCalc;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public dtCubeMesureSelectRow this[int index] {
                get {
                    return ((dtCubeMesureSelectRow)(this.Rows[index]));
                }
            }
            
            public void AdddtCubeMesureSelectRow(dtCubeMesureSelectRow row) {
                this.Rows.Add(row);
            }
            
            public dtCubeMesureSelectRow NewdtCubeMesureSelectRow() {
                return ((dtCubeMesureSelectRow)(this.NewRow()));
            }
            
            public void RemovedtCubeMesureSelectRow(dtCubeMesureSelectRow row) {
                this.Rows.Remove(row);
            }
            
            public dtCubeMesureSelectRow FindByCubeName(string CubeName) {
                return ((dtCubeMesureSelectRow)(this.Rows.Find(new object[] {
                            CubeName})));
            }
            
            public override global::System.Data.DataTable Clone() {
                dtCubeMesureSelectDataTable cln = ((dtCubeMesureSelectDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new dtCubeMesureSelectDataTable();
            }
            
            internal void InitVars() {
                this.columnData = base.Columns["Data"];
                this.columnCubeName = base.Columns["CubeName"];
                this.columnFieldName_Gen = base.Columns["FieldName_Gen"];
                this.columnFieldName_Typ = base.Columns["FieldName_Typ"];
                this.columnPosition = base.Columns["Position"];
                this.columnIsCalc_Main = base.Columns["IsCalc_Main"];
                this.columnCubeName_OperandA = base.Columns["CubeName_OperandA"];
                this.columnCubeName_OperandB = base.Columns["CubeName_OperandB"];
                this.columnVisible = base.Columns["Visible"];
                this.columnIsCalc_Typ = base.Columns["IsCalc_Typ"];
                this.columnLongName = base.Columns["LongName"];
                this.columnIsSelectedInGraph = base.Columns["IsSelectedInGraph"];
                this.columnid_Style = base.Columns["id_Style"];
                this.columnExternal = base.Columns["External"];
                this.columnExternalDatamart = base.Columns["ExternalDatamart"];
                this.columnIsCalc = base.Columns["IsCalc"];
            }
            
            private void InitClass() {
                this.columnData = new global::System.Data.DataColumn("Data", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnData);
                this.columnCubeName = new global::System.Data.DataColumn("CubeName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCubeName);
                this.columnFieldName_Gen = new global::System.Data.DataColumn("FieldName_Gen", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFieldName_Gen);
                this.columnFieldName_Typ = new global::System.Data.DataColumn("FieldName_Typ", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFieldName_Typ);
                this.columnPosition = new global::System.Data.DataColumn("Position", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPosition);
                this.columnIsCalc_Main = new global::System.Data.DataColumn("IsCalc_Main", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnIsCalc_Main);
                this.columnCubeName_OperandA = new global::System.Data.DataColumn("CubeName_OperandA", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCubeName_OperandA);
                this.columnCubeName_OperandB = new global::System.Data.DataColumn("CubeName_OperandB", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCubeName_OperandB);
                this.columnVisible = new global::System.Data.DataColumn("Visible", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnVisible);
                this.columnIsCalc_Typ = new global::System.Data.DataColumn("IsCalc_Typ", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnIsCalc_Typ);
                this.columnLongName = new global::System.Data.DataColumn("LongName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnLongName);
                this.columnIsSelectedInGraph = new global::System.Data.DataColumn("IsSelectedInGraph", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnIsSelectedInGraph);
                this.columnid_Style = new global::System.Data.DataColumn("id_Style", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_Style);
                this.columnExternal = new global::System.Data.DataColumn("External", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnExternal);
                this.columnExternalDatamart = new global::System.Data.DataColumn("ExternalDatamart", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnExternalDatamart);
                this.columnIsCalc = new global::System.Data.DataColumn("IsCalc", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnIsCalc);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnCubeName}, true));
                this.columnCubeName.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new dtCubeMesureSelectRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(dtCubeMesureSelectRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class dtCubeMesureSelectRow : global::System.Data.DataRow {
            
            private dtCubeMesureSelectDataTable tabledtCubeMesureSelect;
            
            internal dtCubeMesureSelectRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledtCubeMesureSelect = ((dtCubeMesureSelectDataTable)(this.Table));
            }
            
            public string Data {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeMesureSelect.DataColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Data\' in table \'dtCubeMesureSelect\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesureSelect.DataColumn] = value;
                }
            }
            
            public string CubeName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeMesureSelect.CubeNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'CubeName\' in table \'dtCubeMesureSelect\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesureSelect.CubeNameColumn] = value;
                }
            }
            
            public string FieldName_Gen {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeMesureSelect.FieldName_GenColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'FieldName_Gen\' in table \'dtCubeMesureSelect\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesureSelect.FieldName_GenColumn] = value;
                }
            }
            
            public string FieldName_Typ {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeMesureSelect.FieldName_TypColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'FieldName_Typ\' in table \'dtCubeMesureSelect\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesureSelect.FieldName_TypColumn] = value;
                }
            }
            
            public int Position {
                get {
                    try {
                        return ((int)(this[this.tabledtCubeMesureSelect.PositionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Position\' in table \'dtCubeMesureSelect\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesureSelect.PositionColumn] = value;
                }
            }
            
            public bool IsCalc_Main {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeMesureSelect.IsCalc_MainColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'IsCalc_Main\' in table \'dtCubeMesureSelect\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesureSelect.IsCalc_MainColumn] = value;
                }
            }
            
            public string CubeName_OperandA {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeMesureSelect.CubeName_OperandAColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'CubeName_OperandA\' in table \'dtCubeMesureSelect\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesureSelect.CubeName_OperandAColumn] = value;
                }
            }
            
            public string CubeName_OperandB {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeMesureSelect.CubeName_OperandBColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'CubeName_OperandB\' in table \'dtCubeMesureSelect\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesureSelect.CubeName_OperandBColumn] = value;
                }
            }
            
            public bool Visible {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeMesureSelect.VisibleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Visible\' in table \'dtCubeMesureSelect\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesureSelect.VisibleColumn] = value;
                }
            }
            
            public bool IsCalc_Typ {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeMesureSelect.IsCalc_TypColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'IsCalc_Typ\' in table \'dtCubeMesureSelect\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesureSelect.IsCalc_TypColumn] = value;
                }
            }
            
            public string LongName {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeMesureSelect.LongNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'LongName\' in table \'dtCubeMesureSelect\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesureSelect.LongNameColumn] = value;
                }
            }
            
            public bool IsSelectedInGraph {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeMesureSelect.IsSelectedInGraphColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'IsSelectedInGraph\' in table \'dtCubeMesureSelect\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesureSelect.IsSelectedInGraphColumn] = value;
                }
            }
            
            public short id_Style {
                get {
                    try {
                        return ((short)(this[this.tabledtCubeMesureSelect.id_StyleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_Style\' in table \'dtCubeMesureSelect\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesureSelect.id_StyleColumn] = value;
                }
            }
            
            public bool External {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeMesureSelect.ExternalColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'External\' in table \'dtCubeMesureSelect\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesureSelect.ExternalColumn] = value;
                }
            }
            
            public bool IsCalc {
                get {
                    try {
                        return ((bool)(this[this.tabledtCubeMesureSelect.IsCalcColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'IsCalc\' in table \'dtCubeMesureSelect\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeMesureSelect.IsCalcColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class dtCubeMesureSelectRowChangeEvent : global::System.EventArgs {
            
            private dtCubeMesureSelectRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public dtCubeMesureSelectRowChangeEvent(dtCubeMesureSelectRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public dtCubeMesureSelectRow Row {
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
        public partial class dtCubeZoomDataTable : global::System.Data.TypedTableBase<dtCubeZoomRow> {
            private global::System.Data.DataColumn columnDateClic;
            
            public global::System.Data.DataColumn DateClicColumn {
                get {
                    return this.columnDateClic;
                }
            }
            
            
            private global::System.Data.DataColumn columnCatEnfant;
            
            private global::System.Data.DataColumn columnCatParent;
            
            public dtCubeZoomDataTable() {
                this.TableName = "dtCubeZoom";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn CatEnfantColumn {
                get {
                    return this.columnCatEnfant;
                }
            }
            
            public global::System.Data.DataColumn CatParentColumn {
                get {
                    return this.columnCatParent;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public dtCubeZoomRow this[int index] {
                get {
                    return ((dtCubeZoomRow)(this.Rows[index]));
                }
            }
            
            public void AdddtCubeZoomRow(dtCubeZoomRow row) {
                this.Rows.Add(row);
            }
            
            public dtCubeZoomRow NewdtCubeZoomRow() {
                return ((dtCubeZoomRow)(this.NewRow()));
            }
            
            public dtCubeZoomRow FindByCatParentCatEnfant(string CatParent, string CatEnfant) {
                return ((dtCubeZoomRow)(this.Rows.Find(new object[] {
                            CatParent,
                            CatEnfant})));
            }
            
            public override global::System.Data.DataTable Clone() {
                dtCubeZoomDataTable cln = ((dtCubeZoomDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new dtCubeZoomDataTable();
            }
            
            internal void InitVars() {
                this.columnDateClic = base.Columns["DateClic"];
                this.columnCatEnfant = base.Columns["CatEnfant"];
                this.columnCatParent = base.Columns["CatParent"];
            }
            
            private void InitClass() {
                this.columnDateClic = new global::System.Data.DataColumn("DateClic", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDateClic);
                this.columnCatEnfant = new global::System.Data.DataColumn("CatEnfant", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCatEnfant);
                this.columnCatParent = new global::System.Data.DataColumn("CatParent", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCatParent);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnCatParent,
                                this.columnCatEnfant}, true));
                this.columnCatParent.AllowDBNull = false;
                this.columnCatEnfant.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new dtCubeZoomRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(dtCubeZoomRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class dtCubeZoomRow : global::System.Data.DataRow {
            public global::System.DateTime DateClic {
                get {
                    try {
                        return ((global::System.DateTime)(this[this.tabledtCubeZoom.DateClicColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'DateClic\' in table \'dtCubeZoom\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeZoom.DateClicColumn] = value;
                }
            }
            
            
            private dtCubeZoomDataTable tabledtCubeZoom;
            
            internal dtCubeZoomRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledtCubeZoom = ((dtCubeZoomDataTable)(this.Table));
            }
            
            public string CatEnfant {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeZoom.CatEnfantColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'CatEnfant\' in table \'dtCubeZoom\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeZoom.CatEnfantColumn] = value;
                }
            }
            
            public string CatParent {
                get {
                    try {
                        return ((string)(this[this.tabledtCubeZoom.CatParentColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'CatParent\' in table \'dtCubeZoom\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtCubeZoom.CatParentColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class dtCubeZoomRowChangeEvent : global::System.EventArgs {
            
            private dtCubeZoomRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public dtCubeZoomRowChangeEvent(dtCubeZoomRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public dtCubeZoomRow Row {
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
