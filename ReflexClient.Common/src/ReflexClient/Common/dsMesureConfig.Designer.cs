namespace ReflexClient.Common {
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    public partial class dsMesureConfig : global::System.Data.DataSet {
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class dtMesureDataTable : global::System.Data.TypedTableBase<dtMesureRow> {
            
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public event dtMesureRowChangeEventHandler dtMesureRowDeleting {
                add {
                    dtMesureRowChangeEventHandler current = this.dtMesureRowDeletingHandler;
                    dtMesureRowChangeEventHandler previous;
                    do {
                        previous = current;
                        dtMesureRowChangeEventHandler combined = ((dtMesureRowChangeEventHandler)(global::System.Delegate.Combine(previous, value)));
                        current = global::System.Threading.Interlocked.CompareExchange<dtMesureRowChangeEventHandler>(ref this.dtMesureRowDeletingHandler, combined, previous);
                    } while (!object.ReferenceEquals(current, previous));
                }
                remove {
                    dtMesureRowChangeEventHandler current = this.dtMesureRowDeletingHandler;
                    dtMesureRowChangeEventHandler previous;
                    do {
                        previous = current;
                        dtMesureRowChangeEventHandler reduced = ((dtMesureRowChangeEventHandler)(global::System.Delegate.Remove(previous, value)));
                        current = global::System.Threading.Interlocked.CompareExchange<dtMesureRowChangeEventHandler>(ref this.dtMesureRowDeletingHandler, reduced, previous);
                    } while (!object.ReferenceEquals(current, previous));
                }
            }
            
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public event dtMesureRowChangeEventHandler dtMesureRowDeleted {
                add {
                    dtMesureRowChangeEventHandler current = this.dtMesureRowDeletedHandler;
                    dtMesureRowChangeEventHandler previous;
                    do {
                        previous = current;
                        dtMesureRowChangeEventHandler combined = ((dtMesureRowChangeEventHandler)(global::System.Delegate.Combine(previous, value)));
                        current = global::System.Threading.Interlocked.CompareExchange<dtMesureRowChangeEventHandler>(ref this.dtMesureRowDeletedHandler, combined, previous);
                    } while (!object.ReferenceEquals(current, previous));
                }
                remove {
                    dtMesureRowChangeEventHandler current = this.dtMesureRowDeletedHandler;
                    dtMesureRowChangeEventHandler previous;
                    do {
                        previous = current;
                        dtMesureRowChangeEventHandler reduced = ((dtMesureRowChangeEventHandler)(global::System.Delegate.Remove(previous, value)));
                        current = global::System.Threading.Interlocked.CompareExchange<dtMesureRowChangeEventHandler>(ref this.dtMesureRowDeletedHandler, reduced, previous);
                    } while (!object.ReferenceEquals(current, previous));
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void AdddtMesureRow(dtMesureRow row) {
                this.Rows.Add(row);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public dtMesureRow AdddtMesureRow(string ShortName, string LongName, short id_Style, short Index, string Operat, string OperandA, string OperandB, string Expression, bool Cube_Field, bool List_Field, int Colorization, string GroupName, bool List_SumVisible, short List_Width, short List_DecimalDigits, string FieldName, int Position, short Cube_DecimalDigits, string FieldCode, bool Standard, bool Generic, string RacineCle, string GroupPath, bool Confidentiel, bool External) {
                dtMesureRow rowdtMesureRow = ((dtMesureRow)(this.NewRow()));
                object[] columnValuesArray = new object[] {
                        ShortName,
                        LongName,
                        id_Style,
                        Index,
                        Operat,
                        OperandA,
                        OperandB,
                        Expression,
                        Cube_Field,
                        List_Field,
                        Colorization,
                        GroupName,
                        List_SumVisible,
                        List_Width,
                        List_DecimalDigits,
                        FieldName,
                        Position,
                        Cube_DecimalDigits,
                        FieldCode,
                        Standard,
                        Generic,
                        RacineCle,
                        GroupPath,
                        Confidentiel,
                        External};
                rowdtMesureRow.ItemArray = columnValuesArray;
                this.Rows.Add(rowdtMesureRow);
                return rowdtMesureRow;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public dtMesureRow FindByFieldName(string FieldName) {
                return ((dtMesureRow)(this.Rows.Find(new object[] {
                            FieldName})));
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                dtMesureDataTable cln = ((dtMesureDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new dtMesureDataTable();
            }

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal void InitVars() {
                this.columnShortName = base.Columns["ShortName"];
                this.columnLongName = base.Columns["LongName"];
                this.columnid_Style = base.Columns["id_Style"];
                this.columnIndex = base.Columns["Index"];
                this.columnOperat = base.Columns["Operat"];
                this.columnOperandA = base.Columns["OperandA"];
                this.columnOperandB = base.Columns["OperandB"];
                this.columnExpression = base.Columns["Expression"];
                this.columnCube_Field = base.Columns["Cube_Field"];
                this.columnList_Field = base.Columns["List_Field"];
                this.columnColorization = base.Columns["Colorization"];
                this.columnGroupName = base.Columns["GroupName"];
                this.columnList_SumVisible = base.Columns["List_SumVisible"];
                this.columnList_Width = base.Columns["List_Width"];
                this.columnList_DecimalDigits = base.Columns["List_DecimalDigits"];
                this.columnFieldName = base.Columns["FieldName"];
                this.columnPosition = base.Columns["Position"];
                this.columnCube_DecimalDigits = base.Columns["Cube_DecimalDigits"];
                this.columnFieldCode = base.Columns["FieldCode"];
                this.columnStandard = base.Columns["Standard"];
                this.columnGeneric = base.Columns["Generic"];
                this.columnRacineCle = base.Columns["RacineCle"];
                this.columnGroupPath = base.Columns["GroupPath"];
                this.columnConfidentiel = base.Columns["Confidentiel"];
                this.columnExternal = base.Columns["External"];
            }
        }
    }
}
