#pragma warning disable 1591
// Generated from the parts' uses of dsRegistre0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsRegistre0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsRegistre0 : global::System.Data.DataSet {
        
        private CommandTextDataTable tableCommandText;
        
        private ErrorMsgDataTable tableErrorMsg;
        
        private ReadKeyDataTable tableReadKey;
        
        private ResultDataTable tableResult;
        
        private crms_registreDataTable tablecrms_registre;
        
        public dsRegistre0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public CommandTextDataTable CommandText {
            get {
                return this.tableCommandText;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public ErrorMsgDataTable ErrorMsg {
            get {
                return this.tableErrorMsg;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public ReadKeyDataTable ReadKey {
            get {
                return this.tableReadKey;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public ResultDataTable Result {
            get {
                return this.tableResult;
            }
        }
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crms_registreDataTable crms_registre {
            get {
                return this.tablecrms_registre;
            }
        }
        
        public override global::System.Data.DataSet Clone() {
            dsRegistre0 cln = ((dsRegistre0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tableCommandText = ((CommandTextDataTable)(base.Tables["CommandText"]));
            if ((this.tableCommandText != null)) {
                this.tableCommandText.InitVars();
            }
            this.tableErrorMsg = ((ErrorMsgDataTable)(base.Tables["ErrorMsg"]));
            if ((this.tableErrorMsg != null)) {
                this.tableErrorMsg.InitVars();
            }
            this.tableReadKey = ((ReadKeyDataTable)(base.Tables["ReadKey"]));
            if ((this.tableReadKey != null)) {
                this.tableReadKey.InitVars();
            }
            this.tableResult = ((ResultDataTable)(base.Tables["Result"]));
            if ((this.tableResult != null)) {
                this.tableResult.InitVars();
            }
            this.tablecrms_registre = ((crms_registreDataTable)(base.Tables["crms_registre"]));
            if ((this.tablecrms_registre != null)) {
                this.tablecrms_registre.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsRegistre0";
            this.EnforceConstraints = true;
            this.tableCommandText = new CommandTextDataTable();
            base.Tables.Add(this.tableCommandText);
            this.tableErrorMsg = new ErrorMsgDataTable();
            base.Tables.Add(this.tableErrorMsg);
            this.tableReadKey = new ReadKeyDataTable();
            base.Tables.Add(this.tableReadKey);
            this.tableResult = new ResultDataTable();
            base.Tables.Add(this.tableResult);
            this.tablecrms_registre = new crms_registreDataTable();
            base.Tables.Add(this.tablecrms_registre);
        }
        
        public delegate void CommandTextRowChangeEventHandler(object sender, CommandTextRowChangeEvent e);
        
        public delegate void ErrorMsgRowChangeEventHandler(object sender, ErrorMsgRowChangeEvent e);
        
        public delegate void ReadKeyRowChangeEventHandler(object sender, ReadKeyRowChangeEvent e);
        
        public delegate void ResultRowChangeEventHandler(object sender, ResultRowChangeEvent e);
        
        public delegate void crms_registreRowChangeEventHandler(object sender, crms_registreRowChangeEvent e);
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class CommandTextDataTable : global::System.Data.TypedTableBase<CommandTextRow> {
            
            public CommandTextDataTable() {
                this.TableName = "CommandText";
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
            
            public CommandTextRow this[int index] {
                get {
                    return ((CommandTextRow)(this.Rows[index]));
                }
            }
            
            public void AddCommandTextRow(CommandTextRow row) {
                this.Rows.Add(row);
            }
            
            public CommandTextRow NewCommandTextRow() {
                return ((CommandTextRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                CommandTextDataTable cln = ((CommandTextDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new CommandTextDataTable();
            }
            
            internal void InitVars() {
            }
            
            private void InitClass() {
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new CommandTextRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(CommandTextRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class CommandTextRow : global::System.Data.DataRow {
            
            private CommandTextDataTable tableCommandText;
            
            internal CommandTextRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tableCommandText = ((CommandTextDataTable)(this.Table));
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class CommandTextRowChangeEvent : global::System.EventArgs {
            
            private CommandTextRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public CommandTextRowChangeEvent(CommandTextRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public CommandTextRow Row {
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
        public partial class ErrorMsgDataTable : global::System.Data.TypedTableBase<ErrorMsgRow> {
            
            public ErrorMsgDataTable() {
                this.TableName = "ErrorMsg";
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
            
            public ErrorMsgRow this[int index] {
                get {
                    return ((ErrorMsgRow)(this.Rows[index]));
                }
            }
            
            public void AddErrorMsgRow(ErrorMsgRow row) {
                this.Rows.Add(row);
            }
            
            public ErrorMsgRow NewErrorMsgRow() {
                return ((ErrorMsgRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                ErrorMsgDataTable cln = ((ErrorMsgDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new ErrorMsgDataTable();
            }
            
            internal void InitVars() {
            }
            
            private void InitClass() {
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new ErrorMsgRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(ErrorMsgRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class ErrorMsgRow : global::System.Data.DataRow {
            
            private ErrorMsgDataTable tableErrorMsg;
            
            internal ErrorMsgRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tableErrorMsg = ((ErrorMsgDataTable)(this.Table));
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class ErrorMsgRowChangeEvent : global::System.EventArgs {
            
            private ErrorMsgRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public ErrorMsgRowChangeEvent(ErrorMsgRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public ErrorMsgRow Row {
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
        public partial class ReadKeyDataTable : global::System.Data.TypedTableBase<ReadKeyRow> {
            
            public ReadKeyDataTable() {
                this.TableName = "ReadKey";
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
            
            public ReadKeyRow this[int index] {
                get {
                    return ((ReadKeyRow)(this.Rows[index]));
                }
            }
            
            public void AddReadKeyRow(ReadKeyRow row) {
                this.Rows.Add(row);
            }
            
            public ReadKeyRow NewReadKeyRow() {
                return ((ReadKeyRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                ReadKeyDataTable cln = ((ReadKeyDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new ReadKeyDataTable();
            }
            
            internal void InitVars() {
            }
            
            private void InitClass() {
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new ReadKeyRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(ReadKeyRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class ReadKeyRow : global::System.Data.DataRow {
            
            private ReadKeyDataTable tableReadKey;
            
            internal ReadKeyRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tableReadKey = ((ReadKeyDataTable)(this.Table));
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class ReadKeyRowChangeEvent : global::System.EventArgs {
            
            private ReadKeyRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public ReadKeyRowChangeEvent(ReadKeyRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public ReadKeyRow Row {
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
        public partial class ResultDataTable : global::System.Data.TypedTableBase<ResultRow> {
            
            public ResultDataTable() {
                this.TableName = "Result";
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
            
            public ResultRow this[int index] {
                get {
                    return ((ResultRow)(this.Rows[index]));
                }
            }
            
            public void AddResultRow(ResultRow row) {
                this.Rows.Add(row);
            }
            
            public ResultRow NewResultRow() {
                return ((ResultRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                ResultDataTable cln = ((ResultDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new ResultDataTable();
            }
            
            internal void InitVars() {
            }
            
            private void InitClass() {
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new ResultRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(ResultRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class ResultRow : global::System.Data.DataRow {
            
            private ResultDataTable tableResult;
            
            internal ResultRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tableResult = ((ResultDataTable)(this.Table));
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class ResultRowChangeEvent : global::System.EventArgs {
            
            private ResultRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public ResultRowChangeEvent(ResultRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public ResultRow Row {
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
        public partial class crms_registreDataTable : global::System.Data.TypedTableBase<crms_registreRow> {
            
            private global::System.Data.DataColumn columncle;
            
            private global::System.Data.DataColumn columnvaleur;
            
            public crms_registreDataTable() {
                this.TableName = "crms_registre";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            public global::System.Data.DataColumn cleColumn {
                get {
                    return this.columncle;
                }
            }
            
            public global::System.Data.DataColumn valeurColumn {
                get {
                    return this.columnvaleur;
                }
            }
            
            [global::System.ComponentModel.Browsable(false)]
            public int Count {
                get {
                    return this.Rows.Count;
                }
            }
            
            public crms_registreRow this[int index] {
                get {
                    return ((crms_registreRow)(this.Rows[index]));
                }
            }
            
            public void Addcrms_registreRow(crms_registreRow row) {
                this.Rows.Add(row);
            }
            
            public crms_registreRow Newcrms_registreRow() {
                return ((crms_registreRow)(this.NewRow()));
            }
            
            public crms_registreRow FindBycle(string cle) {
                return ((crms_registreRow)(this.Rows.Find(new object[] {
                            cle})));
            }
            
            public override global::System.Data.DataTable Clone() {
                crms_registreDataTable cln = ((crms_registreDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crms_registreDataTable();
            }
            
            internal void InitVars() {
                this.columncle = base.Columns["cle"];
                this.columnvaleur = base.Columns["valeur"];
            }
            
            private void InitClass() {
                this.columncle = new global::System.Data.DataColumn("cle", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncle);
                this.columnvaleur = new global::System.Data.DataColumn("valeur", typeof(decimal), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnvaleur);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columncle}, true));
                this.columncle.AllowDBNull = false;
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crms_registreRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crms_registreRow);
            }
            
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class crms_registreRow : global::System.Data.DataRow {
            
            private crms_registreDataTable tablecrms_registre;
            
            internal crms_registreRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrms_registre = ((crms_registreDataTable)(this.Table));
            }
            
            public string cle {
                get {
                    try {
                        return ((string)(this[this.tablecrms_registre.cleColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'cle\' in table \'crms_registre\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_registre.cleColumn] = value;
                }
            }
            
            public decimal valeur {
                get {
                    try {
                        return ((decimal)(this[this.tablecrms_registre.valeurColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'valeur\' in table \'crms_registre\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrms_registre.valeurColumn] = value;
                }
            }
            
        }
        
        /// <summary>
        ///Row event argument class
        ///</summary>
        public class crms_registreRowChangeEvent : global::System.EventArgs {
            
            private crms_registreRow eventRow;
            
            private global::System.Data.DataRowAction eventAction;
            
            public crms_registreRowChangeEvent(crms_registreRow row, global::System.Data.DataRowAction action) {
                this.eventRow = row;
                this.eventAction = action;
            }
            
            public crms_registreRow Row {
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
