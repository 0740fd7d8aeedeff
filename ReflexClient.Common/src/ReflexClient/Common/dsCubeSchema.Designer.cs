namespace ReflexClient.Common {
    
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    public partial class dsCubeSchema : global::System.Data.DataSet {

        public partial class dtCubeChampDataTable : global::System.Data.TypedTableBase<dtCubeChampRow> {
            
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public event dtCubeChampRowChangeEventHandler dtCubeChampRowDeleting {
                add {
                    dtCubeChampRowChangeEventHandler current = this.dtCubeChampRowDeletingHandler;
                    dtCubeChampRowChangeEventHandler previous;
                    do {
                        previous = current;
                        dtCubeChampRowChangeEventHandler combined = ((dtCubeChampRowChangeEventHandler)(global::System.Delegate.Combine(previous, value)));
                        current = global::System.Threading.Interlocked.CompareExchange(ref this.dtCubeChampRowDeletingHandler, combined, previous);
                    } while (((object)(current)) != ((object)(previous)));
                }
                remove {
                    dtCubeChampRowChangeEventHandler current = this.dtCubeChampRowDeletingHandler;
                    dtCubeChampRowChangeEventHandler previous;
                    do {
                        previous = current;
                        dtCubeChampRowChangeEventHandler reduced = ((dtCubeChampRowChangeEventHandler)(global::System.Delegate.Remove(previous, value)));
                        current = global::System.Threading.Interlocked.CompareExchange(ref this.dtCubeChampRowDeletingHandler, reduced, previous);
                    } while (((object)(current)) != ((object)(previous)));
                }
            }
            
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public event dtCubeChampRowChangeEventHandler dtCubeChampRowDeleted {
                add {
                    dtCubeChampRowChangeEventHandler current = this.dtCubeChampRowDeletedHandler;
                    dtCubeChampRowChangeEventHandler previous;
                    do {
                        previous = current;
                        dtCubeChampRowChangeEventHandler combined = ((dtCubeChampRowChangeEventHandler)(global::System.Delegate.Combine(previous, value)));
                        current = global::System.Threading.Interlocked.CompareExchange(ref this.dtCubeChampRowDeletedHandler, combined, previous);
                    } while (((object)(current)) != ((object)(previous)));
                }
                remove {
                    dtCubeChampRowChangeEventHandler current = this.dtCubeChampRowDeletedHandler;
                    dtCubeChampRowChangeEventHandler previous;
                    do {
                        previous = current;
                        dtCubeChampRowChangeEventHandler reduced = ((dtCubeChampRowChangeEventHandler)(global::System.Delegate.Remove(previous, value)));
                        current = global::System.Threading.Interlocked.CompareExchange(ref this.dtCubeChampRowDeletedHandler, reduced, previous);
                    } while (((object)(current)) != ((object)(previous)));
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void AdddtCubeChampRow(dtCubeChampRow row) {
                this.Rows.Add(row);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public dtCubeChampRow FindByFieldName(string FieldName) {
                return ((dtCubeChampRow)(this.Rows.Find(new object[] {
                            FieldName})));
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                dtCubeChampDataTable cln = ((dtCubeChampDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new dtCubeChampDataTable();
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal void InitVars() {
                this.columnFieldName = base.Columns["FieldName"];
                this.columnList_LongName = base.Columns["List_LongName"];
                this.columnShortName = base.Columns["ShortName"];
                this.columnGroupName = base.Columns["GroupName"];
                this.columnList_Width = base.Columns["List_Width"];
                this.columnList_SumVisible = base.Columns["List_SumVisible"];
                this.columnDisplayParent = base.Columns["DisplayParent"];
                this.columnList_GridEnabled = base.Columns["List_GridEnabled"];
                this.columnCube_CatDigits = base.Columns["Cube_CatDigits"];
                this.columnList_DecimalDigits = base.Columns["List_DecimalDigits"];
                this.columnCube_MeasureStyle = base.Columns["Cube_MeasureStyle"];
                this.columnCube_Operat = base.Columns["Cube_Operat"];
                this.columnCube_OperandA = base.Columns["Cube_OperandA"];
                this.columnCube_OperandB = base.Columns["Cube_OperandB"];
                this.columnCube_Expression = base.Columns["Cube_Expression"];
                this.columnList_Id_Style = base.Columns["List_Id_Style"];
                this.columnCube_CatStyle = base.Columns["Cube_CatStyle"];
                this.columnCube_Colorization = base.Columns["Cube_Colorization"];
                this.columnCube_DisplayFieldName = base.Columns["Cube_DisplayFieldName"];
                this.columnCube_LongName = base.Columns["Cube_LongName"];
                this.columnCube_Axis = base.Columns["Cube_Axis"];
                this.columnTextTrue = base.Columns["TextTrue"];
                this.columnTextFalse = base.Columns["TextFalse"];
                this.columnHS_SQLSelect = base.Columns["HS_SQLSelect"];
                this.columnHS_SQLGroupBy = base.Columns["HS_SQLGroupBy"];
                this.columnHS_SQLJoin = base.Columns["HS_SQLJoin"];
                this.columnList_Field = base.Columns["List_Field"];
                this.columnList_FilterEnabled = base.Columns["List_FilterEnabled"];
                this.columnCube_SQLSelect = base.Columns["Cube_SQLSelect"];
                this.columnList_SQLSelect = base.Columns["List_SQLSelect"];
                this.columnDisplayTableId = base.Columns["DisplayTableId"];
                this.columnJoinTableId = base.Columns["JoinTableId"];
                this.columnMayBeEmpty = base.Columns["MayBeEmpty"];
                this.columnDisplayColumn = base.Columns["DisplayColumn"];
                this.columnJoinAlias = base.Columns["JoinAlias"];
                this.columnCube_ParentFieldName = base.Columns["Cube_ParentFieldName"];
                this.columnBoolFieldName = base.Columns["BoolFieldName"];
                this.columnTextNull = base.Columns["TextNull"];
                this.columnCodColumn = base.Columns["CodColumn"];
                this.columnCube_DecimalDigits = base.Columns["Cube_DecimalDigits"];
                this.columnTyp_Generique = base.Columns["Typ_Generique"];
                this.columnCodParent = base.Columns["CodParent"];
                this.columnCube_Width = base.Columns["Cube_Width"];
                this.columnPosition = base.Columns["Position"];
                this.columnList_HeaderText = base.Columns["List_HeaderText"];
                this.columnRacineCle = base.Columns["RacineCle"];
                this.columnConsolidation = base.Columns["Consolidation"];
                this.columnStandard = base.Columns["Standard"];
                this.columnDisplayAlias = base.Columns["DisplayAlias"];
                this.columnCube_DisplaySQLSelect = base.Columns["Cube_DisplaySQLSelect"];
                this.columnList_InDisplayTable = base.Columns["List_InDisplayTable"];
                this.columnConfidentiel = base.Columns["Confidentiel"];
                this.columnCube_FilterEnabled = base.Columns["Cube_FilterEnabled"];
                this.columnTranslate_SQL = base.Columns["Translate_SQL"];
                this.columnCube_AxisEnabled = base.Columns["Cube_AxisEnabled"];
                this.columnExternal = base.Columns["External"];
                this.columnNotFilledCode = base.Columns["NotFilledCode"];
            }
        }
    }
}
