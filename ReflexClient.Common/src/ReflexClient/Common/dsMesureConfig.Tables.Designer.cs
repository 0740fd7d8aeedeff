#pragma warning disable 1591
// Generated from the parts' uses of dsMesureConfig.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsMesureConfig")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsMesureConfig : global::System.Data.DataSet {
        
        private dtGroupeDataTable tabledtGroupe;
        
        private dtMesureDataTable tabledtMesure;
        
        public dsMesureConfig() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public dtGroupeDataTable dtGroupe {
            get {
                return this.tabledtGroupe;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public dtMesureDataTable dtMesure {
            get {
                return this.tabledtMesure;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsMesureConfig cln = ((dsMesureConfig)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tabledtGroupe = ((dtGroupeDataTable)(base.Tables["dtGroupe"]));
            if ((this.tabledtGroupe != null)) {
                this.tabledtGroupe.InitVars();
            }
            this.tabledtMesure = ((dtMesureDataTable)(base.Tables["dtMesure"]));
            if ((this.tabledtMesure != null)) {
                this.tabledtMesure.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsMesureConfig";
            this.EnforceConstraints = true;
            this.tabledtGroupe = new dtGroupeDataTable();
            base.Tables.Add(this.tabledtGroupe);
            this.tabledtMesure = new dtMesureDataTable();
            base.Tables.Add(this.tabledtMesure);
        }
        
        public delegate void dtGroupeRowChangeEventHandler(object sender, dtGroupeRowChangeEvent e);
        
        public delegate void dtMesureRowChangeEventHandler(object sender, dtMesureRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class dtGroupeDataTable : global::System.Data.TypedTableBase<dtGroupeRow> {
            
            private global::System.Data.DataColumn columnGeneric;
            
            private global::System.Data.DataColumn columnGroupName;
            
            private global::System.Data.DataColumn columnIndex;
            
            private global::System.Data.DataColumn columnLongName;
            
            private global::System.Data.DataColumn columnParentName;
            
            private global::System.Data.DataColumn columnPosition;
            
            private global::System.Data.DataColumn columnRacineCle;
            
            private global::System.Data.DataColumn columnStandard;
            
            public dtGroupeDataTable() {
                this.TableName = "dtGroupe";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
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
            
            public global::System.Data.DataColumn IndexColumn {
                get {
                    return this.columnIndex;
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
            
            public global::System.Data.DataColumn RacineCleColumn {
                get {
                    return this.columnRacineCle;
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
            
            public dtGroupeRow this[int index] {
                get {
                    return ((dtGroupeRow)(this.Rows[index]));
                }
            }
            
            public void AdddtGroupeRow(dtGroupeRow row) {
                this.Rows.Add(row);
            }
            
            public dtGroupeRow NewdtGroupeRow() {
                return ((dtGroupeRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                dtGroupeDataTable cln = ((dtGroupeDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new dtGroupeDataTable();
            }
            
            internal void InitVars() {
                this.columnGeneric = base.Columns["Generic"];
                this.columnGroupName = base.Columns["GroupName"];
                this.columnIndex = base.Columns["Index"];
                this.columnLongName = base.Columns["LongName"];
                this.columnParentName = base.Columns["ParentName"];
                this.columnPosition = base.Columns["Position"];
                this.columnRacineCle = base.Columns["RacineCle"];
                this.columnStandard = base.Columns["Standard"];
            }
            
            private void InitClass() {
                this.columnGeneric = new global::System.Data.DataColumn("Generic", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnGeneric);
                this.columnGroupName = new global::System.Data.DataColumn("GroupName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnGroupName);
                this.columnIndex = new global::System.Data.DataColumn("Index", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnIndex);
                this.columnLongName = new global::System.Data.DataColumn("LongName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnLongName);
                this.columnParentName = new global::System.Data.DataColumn("ParentName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnParentName);
                this.columnPosition = new global::System.Data.DataColumn("Position", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPosition);
                this.columnRacineCle = new global::System.Data.DataColumn("RacineCle", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnRacineCle);
                this.columnStandard = new global::System.Data.DataColumn("Standard", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnStandard);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnGroupName}, true));
                this.columnGroupName.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new dtGroupeRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(dtGroupeRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class dtGroupeRow : global::System.Data.DataRow {
            
            private dtGroupeDataTable tabledtGroupe;
            
            internal dtGroupeRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledtGroupe = ((dtGroupeDataTable)(this.Table));
            }
            
            public bool Generic {
                get {
                    try {
                        return ((bool)(this[this.tabledtGroupe.GenericColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Generic\' in table \'dtGroupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtGroupe.GenericColumn] = value;
                }
            }
            
            public string GroupName {
                get {
                    try {
                        return ((string)(this[this.tabledtGroupe.GroupNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'GroupName\' in table \'dtGroupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtGroupe.GroupNameColumn] = value;
                }
            }
            
            public short Index {
                get {
                    try {
                        return ((short)(this[this.tabledtGroupe.IndexColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Index\' in table \'dtGroupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtGroupe.IndexColumn] = value;
                }
            }
            
            public string LongName {
                get {
                    try {
                        return ((string)(this[this.tabledtGroupe.LongNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'LongName\' in table \'dtGroupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtGroupe.LongNameColumn] = value;
                }
            }
            
            public string ParentName {
                get {
                    try {
                        return ((string)(this[this.tabledtGroupe.ParentNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ParentName\' in table \'dtGroupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtGroupe.ParentNameColumn] = value;
                }
            }
            
            public int Position {
                get {
                    try {
                        return ((int)(this[this.tabledtGroupe.PositionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Position\' in table \'dtGroupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtGroupe.PositionColumn] = value;
                }
            }
            
            public string RacineCle {
                get {
                    try {
                        return ((string)(this[this.tabledtGroupe.RacineCleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'RacineCle\' in table \'dtGroupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtGroupe.RacineCleColumn] = value;
                }
            }
            
            public bool Standard {
                get {
                    try {
                        return ((bool)(this[this.tabledtGroupe.StandardColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Standard\' in table \'dtGroupe\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtGroupe.StandardColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class dtGroupeRowChangeEvent : global::System.EventArgs {
            
            private dtGroupeRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public dtGroupeRowChangeEvent(dtGroupeRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public dtGroupeRow Row {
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
        public partial class dtMesureDataTable : global::System.Data.TypedTableBase<dtMesureRow> {
            
            private global::System.Data.DataColumn columnValuesArray;
            
            private global::System.Data.DataColumn columnShortName;
            
            private global::System.Data.DataColumn columnLongName;
            
            private global::System.Data.DataColumn columnid_Style;
            
            private global::System.Data.DataColumn columnIndex;
            
            private global::System.Data.DataColumn columnOperat;
            
            private global::System.Data.DataColumn columnOperandA;
            
            private global::System.Data.DataColumn columnOperandB;
            
            private global::System.Data.DataColumn columnExpression;
            
            private global::System.Data.DataColumn columnCube_Field;
            
            private global::System.Data.DataColumn columnList_Field;
            
            private global::System.Data.DataColumn columnColorization;
            
            private global::System.Data.DataColumn columnGroupName;
            
            private global::System.Data.DataColumn columnList_SumVisible;
            
            private global::System.Data.DataColumn columnList_Width;
            
            private global::System.Data.DataColumn columnList_DecimalDigits;
            
            private global::System.Data.DataColumn columnFieldName;
            
            private global::System.Data.DataColumn columnPosition;
            
            private global::System.Data.DataColumn columnCube_DecimalDigits;
            
            private global::System.Data.DataColumn columnFieldCode;
            
            private global::System.Data.DataColumn columnStandard;
            
            private global::System.Data.DataColumn columnGeneric;
            
            private global::System.Data.DataColumn columnRacineCle;
            
            private global::System.Data.DataColumn columnGroupPath;
            
            private global::System.Data.DataColumn columnConfidentiel;
            
            private global::System.Data.DataColumn columnExternal;
            
            private dtMesureRowChangeEventHandler dtMesureRowDeletingHandler;
            
            private dtMesureRowChangeEventHandler dtMesureRowDeletedHandler;
            
            public dtMesureDataTable() {
                this.TableName = "dtMesure";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn ValuesArrayColumn {
                get {
                    return this.columnValuesArray;
                }
            }
            
            public global::System.Data.DataColumn ShortNameColumn {
                get {
                    return this.columnShortName;
                }
            }
            
            public global::System.Data.DataColumn LongNameColumn {
                get {
                    return this.columnLongName;
                }
            }
            
            public global::System.Data.DataColumn id_StyleColumn {
                get {
                    return this.columnid_Style;
                }
            }
            
            public global::System.Data.DataColumn IndexColumn {
                get {
                    return this.columnIndex;
                }
            }
            
            public global::System.Data.DataColumn OperatColumn {
                get {
                    return this.columnOperat;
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
            
            public global::System.Data.DataColumn ExpressionColumn {
                get {
                    return this.columnExpression;
                }
            }
            
            public global::System.Data.DataColumn Cube_FieldColumn {
                get {
                    return this.columnCube_Field;
                }
            }
            
            public global::System.Data.DataColumn List_FieldColumn {
                get {
                    return this.columnList_Field;
                }
            }
            
            public global::System.Data.DataColumn ColorizationColumn {
                get {
                    return this.columnColorization;
                }
            }
            
            public global::System.Data.DataColumn GroupNameColumn {
                get {
                    return this.columnGroupName;
                }
            }
            
            public global::System.Data.DataColumn List_SumVisibleColumn {
                get {
                    return this.columnList_SumVisible;
                }
            }
            
            public global::System.Data.DataColumn List_WidthColumn {
                get {
                    return this.columnList_Width;
                }
            }
            
            public global::System.Data.DataColumn List_DecimalDigitsColumn {
                get {
                    return this.columnList_DecimalDigits;
                }
            }
            
            public global::System.Data.DataColumn FieldNameColumn {
                get {
                    return this.columnFieldName;
                }
            }
            
            public global::System.Data.DataColumn PositionColumn {
                get {
                    return this.columnPosition;
                }
            }
            
            public global::System.Data.DataColumn Cube_DecimalDigitsColumn {
                get {
                    return this.columnCube_DecimalDigits;
                }
            }
            
            public global::System.Data.DataColumn FieldCodeColumn {
                get {
                    return this.columnFieldCode;
                }
            }
            
            public global::System.Data.DataColumn StandardColumn {
                get {
                    return this.columnStandard;
                }
            }
            
            public global::System.Data.DataColumn GenericColumn {
                get {
                    return this.columnGeneric;
                }
            }
            
            public global::System.Data.DataColumn RacineCleColumn {
                get {
                    return this.columnRacineCle;
                }
            }
            
            public global::System.Data.DataColumn GroupPathColumn {
                get {
                    return this.columnGroupPath;
                }
            }
            
            public global::System.Data.DataColumn ConfidentielColumn {
                get {
                    return this.columnConfidentiel;
                }
            }
            
            public global::System.Data.DataColumn ExternalColumn {
                get {
                    return this.columnExternal;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public dtMesureRow this[int index] {
                get {
                    return ((dtMesureRow)(this.Rows[index]));
                }
            }
            
            public dtMesureRow NewdtMesureRow() {
                return ((dtMesureRow)(this.NewRow()));
            }
            
            private void InitClass() {
                this.columnValuesArray = new global::System.Data.DataColumn("ValuesArray", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnValuesArray);
                this.columnShortName = new global::System.Data.DataColumn("ShortName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnShortName);
                this.columnLongName = new global::System.Data.DataColumn("LongName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnLongName);
                this.columnid_Style = new global::System.Data.DataColumn("id_Style", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnid_Style);
                this.columnIndex = new global::System.Data.DataColumn("Index", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnIndex);
                this.columnOperat = new global::System.Data.DataColumn("Operat", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOperat);
                this.columnOperandA = new global::System.Data.DataColumn("OperandA", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOperandA);
                this.columnOperandB = new global::System.Data.DataColumn("OperandB", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnOperandB);
                this.columnExpression = new global::System.Data.DataColumn("Expression", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnExpression);
                this.columnCube_Field = new global::System.Data.DataColumn("Cube_Field", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCube_Field);
                this.columnList_Field = new global::System.Data.DataColumn("List_Field", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnList_Field);
                this.columnColorization = new global::System.Data.DataColumn("Colorization", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnColorization);
                this.columnGroupName = new global::System.Data.DataColumn("GroupName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnGroupName);
                this.columnList_SumVisible = new global::System.Data.DataColumn("List_SumVisible", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnList_SumVisible);
                this.columnList_Width = new global::System.Data.DataColumn("List_Width", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnList_Width);
                this.columnList_DecimalDigits = new global::System.Data.DataColumn("List_DecimalDigits", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnList_DecimalDigits);
                this.columnFieldName = new global::System.Data.DataColumn("FieldName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFieldName);
                this.columnPosition = new global::System.Data.DataColumn("Position", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPosition);
                this.columnCube_DecimalDigits = new global::System.Data.DataColumn("Cube_DecimalDigits", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCube_DecimalDigits);
                this.columnFieldCode = new global::System.Data.DataColumn("FieldCode", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFieldCode);
                this.columnStandard = new global::System.Data.DataColumn("Standard", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnStandard);
                this.columnGeneric = new global::System.Data.DataColumn("Generic", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnGeneric);
                this.columnRacineCle = new global::System.Data.DataColumn("RacineCle", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnRacineCle);
                this.columnGroupPath = new global::System.Data.DataColumn("GroupPath", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnGroupPath);
                this.columnConfidentiel = new global::System.Data.DataColumn("Confidentiel", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnConfidentiel);
                this.columnExternal = new global::System.Data.DataColumn("External", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnExternal);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new dtMesureRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(dtMesureRow);
            }
            
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.dtMesureRowDeletingHandler != null)) {
                    this.dtMesureRowDeletingHandler(this, new dtMesureRowChangeEvent(((dtMesureRow)(e.Row)), e.Action));
                }
            }
            
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.dtMesureRowDeletedHandler != null)) {
                    this.dtMesureRowDeletedHandler(this, new dtMesureRowChangeEvent(((dtMesureRow)(e.Row)), e.Action));
                }
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class dtMesureRow : global::System.Data.DataRow {
            
            private dtMesureDataTable tabledtMesure;
            
            internal dtMesureRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tabledtMesure = ((dtMesureDataTable)(this.Table));
            }
            
            public string ValuesArray {
                get {
                    try {
                        return ((string)(this[this.tabledtMesure.ValuesArrayColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ValuesArray\' in table \'dtMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtMesure.ValuesArrayColumn] = value;
                }
            }
            
            public string ShortName {
                get {
                    try {
                        return ((string)(this[this.tabledtMesure.ShortNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ShortName\' in table \'dtMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtMesure.ShortNameColumn] = value;
                }
            }
            
            public string LongName {
                get {
                    try {
                        return ((string)(this[this.tabledtMesure.LongNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'LongName\' in table \'dtMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtMesure.LongNameColumn] = value;
                }
            }
            
            public short id_Style {
                get {
                    try {
                        return ((short)(this[this.tabledtMesure.id_StyleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'id_Style\' in table \'dtMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtMesure.id_StyleColumn] = value;
                }
            }
            
            public short Index {
                get {
                    try {
                        return ((short)(this[this.tabledtMesure.IndexColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Index\' in table \'dtMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtMesure.IndexColumn] = value;
                }
            }
            
            public string Operat {
                get {
                    try {
                        return ((string)(this[this.tabledtMesure.OperatColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Operat\' in table \'dtMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtMesure.OperatColumn] = value;
                }
            }
            
            public string OperandA {
                get {
                    try {
                        return ((string)(this[this.tabledtMesure.OperandAColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'OperandA\' in table \'dtMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtMesure.OperandAColumn] = value;
                }
            }
            
            public string OperandB {
                get {
                    try {
                        return ((string)(this[this.tabledtMesure.OperandBColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'OperandB\' in table \'dtMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtMesure.OperandBColumn] = value;
                }
            }
            
            public string Expression {
                get {
                    try {
                        return ((string)(this[this.tabledtMesure.ExpressionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Expression\' in table \'dtMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtMesure.ExpressionColumn] = value;
                }
            }
            
            public bool Cube_Field {
                get {
                    try {
                        return ((bool)(this[this.tabledtMesure.Cube_FieldColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Cube_Field\' in table \'dtMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtMesure.Cube_FieldColumn] = value;
                }
            }
            
            public bool List_Field {
                get {
                    try {
                        return ((bool)(this[this.tabledtMesure.List_FieldColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'List_Field\' in table \'dtMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtMesure.List_FieldColumn] = value;
                }
            }
            
            public int Colorization {
                get {
                    try {
                        return ((int)(this[this.tabledtMesure.ColorizationColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Colorization\' in table \'dtMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtMesure.ColorizationColumn] = value;
                }
            }
            
            public string GroupName {
                get {
                    try {
                        return ((string)(this[this.tabledtMesure.GroupNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'GroupName\' in table \'dtMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtMesure.GroupNameColumn] = value;
                }
            }
            
            public bool List_SumVisible {
                get {
                    try {
                        return ((bool)(this[this.tabledtMesure.List_SumVisibleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'List_SumVisible\' in table \'dtMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtMesure.List_SumVisibleColumn] = value;
                }
            }
            
            public short List_Width {
                get {
                    try {
                        return ((short)(this[this.tabledtMesure.List_WidthColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'List_Width\' in table \'dtMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtMesure.List_WidthColumn] = value;
                }
            }
            
            public short List_DecimalDigits {
                get {
                    try {
                        return ((short)(this[this.tabledtMesure.List_DecimalDigitsColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'List_DecimalDigits\' in table \'dtMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtMesure.List_DecimalDigitsColumn] = value;
                }
            }
            
            public string FieldName {
                get {
                    try {
                        return ((string)(this[this.tabledtMesure.FieldNameColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'FieldName\' in table \'dtMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtMesure.FieldNameColumn] = value;
                }
            }
            
            public int Position {
                get {
                    try {
                        return ((int)(this[this.tabledtMesure.PositionColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Position\' in table \'dtMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtMesure.PositionColumn] = value;
                }
            }
            
            public short Cube_DecimalDigits {
                get {
                    try {
                        return ((short)(this[this.tabledtMesure.Cube_DecimalDigitsColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Cube_DecimalDigits\' in table \'dtMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtMesure.Cube_DecimalDigitsColumn] = value;
                }
            }
            
            public string FieldCode {
                get {
                    try {
                        return ((string)(this[this.tabledtMesure.FieldCodeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'FieldCode\' in table \'dtMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtMesure.FieldCodeColumn] = value;
                }
            }
            
            public bool Standard {
                get {
                    try {
                        return ((bool)(this[this.tabledtMesure.StandardColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Standard\' in table \'dtMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtMesure.StandardColumn] = value;
                }
            }
            
            public bool Generic {
                get {
                    try {
                        return ((bool)(this[this.tabledtMesure.GenericColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Generic\' in table \'dtMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtMesure.GenericColumn] = value;
                }
            }
            
            public string RacineCle {
                get {
                    try {
                        return ((string)(this[this.tabledtMesure.RacineCleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'RacineCle\' in table \'dtMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtMesure.RacineCleColumn] = value;
                }
            }
            
            public string GroupPath {
                get {
                    try {
                        return ((string)(this[this.tabledtMesure.GroupPathColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'GroupPath\' in table \'dtMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtMesure.GroupPathColumn] = value;
                }
            }
            
            public bool Confidentiel {
                get {
                    try {
                        return ((bool)(this[this.tabledtMesure.ConfidentielColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'Confidentiel\' in table \'dtMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtMesure.ConfidentielColumn] = value;
                }
            }
            
            public bool External {
                get {
                    try {
                        return ((bool)(this[this.tabledtMesure.ExternalColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'External\' in table \'dtMesure\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tabledtMesure.ExternalColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class dtMesureRowChangeEvent : global::System.EventArgs {
            
            private dtMesureRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public dtMesureRowChangeEvent(dtMesureRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public dtMesureRow Row {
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
