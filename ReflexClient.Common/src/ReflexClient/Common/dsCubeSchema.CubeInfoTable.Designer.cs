namespace ReflexClient.Common {
    
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    public partial class dsCubeSchema : global::System.Data.DataSet {
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        public partial class dtCubeInfoDataTable : global::System.Data.TypedTableBase<dtCubeInfoRow> {

            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal void InitVars() {
                this.columnTitreReport = base.Columns[k.dai("", 58478)];
                this.columnTitreCube = base.Columns[k.dai("", 63014)];
                this.columnDef_Measure_FieldName = base.Columns[k.dai("", 59135)];
                this.columnDef_Time_FieldName = base.Columns[k.dai("", 59422)];
                this.columnList_Sort_FieldName1 = base.Columns[k.dai("", 60836)];
                this.columnList_Sort_FieldName2 = base.Columns[k.dai("", 60623)];
                this.columnList_Sort_FieldName3 = base.Columns[k.dai("", 62124)];
                this.columnList_Break_FieldName = base.Columns[k.dai("", 60397)];
                this.columnAbreviation = base.Columns[k.dai("", 57430)];
                this.columnTypeCube = base.Columns[k.dai("", 57926)];
                this.columnIdTableCube = base.Columns[k.dai("", 62331)];
                this.columnNomCube = base.Columns[k.dai("", 63694)];
                this.columnTypeCubeParent = base.Columns[k.dai("", 58000)];
                this.columnAbreviationTableCube = base.Columns[k.dai("", 59436)];
                this.columnPrimaryKeyTableCube = base.Columns[k.dai("", 58252)];
                this.columnNomTableCube = base.Columns[k.dai("", 59514)];
                this.columnNomCourtCube = base.Columns[k.dai("", 62789)];
                this.columnDepuisTablesCRM = base.Columns[k.dai("", 58686)];
                this.columnSuffixeMesureERP = base.Columns[k.dai("", 59770)];
            }
            
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public event dtCubeInfoRowChangeEventHandler dtCubeInfoRowChanged {
                add {
                    dtCubeInfoRowChangeEventHandler previous = null, current = this.dtCubeInfoRowChangedHandler;
                    do
                    {
                        previous = current;
                        current = global::System.Threading.Interlocked.CompareExchange<dtCubeInfoRowChangeEventHandler>(ref this.dtCubeInfoRowChangedHandler, (dtCubeInfoRowChangeEventHandler)global::System.Delegate.Combine(previous, value), previous);
                    }
                    while (current != previous);
                }
                remove {
                    dtCubeInfoRowChangeEventHandler previous = null, current = this.dtCubeInfoRowChangedHandler;
                    do
                    {
                        previous = current;
                        current = global::System.Threading.Interlocked.CompareExchange<dtCubeInfoRowChangeEventHandler>(ref this.dtCubeInfoRowChangedHandler, (dtCubeInfoRowChangeEventHandler)global::System.Delegate.Remove(previous, value), previous);
                    }
                    while (current != previous);
                }
            }
            
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public event dtCubeInfoRowChangeEventHandler dtCubeInfoRowDeleting {
                add {
                    dtCubeInfoRowChangeEventHandler previous = null, current = this.dtCubeInfoRowDeletingHandler;
                    do
                    {
                        previous = current;
                        current = global::System.Threading.Interlocked.CompareExchange<dtCubeInfoRowChangeEventHandler>(ref this.dtCubeInfoRowDeletingHandler, (dtCubeInfoRowChangeEventHandler)global::System.Delegate.Combine(previous, value), previous);
                    }
                    while (current != previous);
                }
                remove {
                    dtCubeInfoRowChangeEventHandler previous = null, current = this.dtCubeInfoRowDeletingHandler;
                    do
                    {
                        previous = current;
                        current = global::System.Threading.Interlocked.CompareExchange<dtCubeInfoRowChangeEventHandler>(ref this.dtCubeInfoRowDeletingHandler, (dtCubeInfoRowChangeEventHandler)global::System.Delegate.Remove(previous, value), previous);
                    }
                    while (current != previous);
                }
            }
            
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public event dtCubeInfoRowChangeEventHandler dtCubeInfoRowDeleted {
                add {
                    dtCubeInfoRowChangeEventHandler previous = null, current = this.dtCubeInfoRowDeletedHandler;
                    do
                    {
                        previous = current;
                        current = global::System.Threading.Interlocked.CompareExchange<dtCubeInfoRowChangeEventHandler>(ref this.dtCubeInfoRowDeletedHandler, (dtCubeInfoRowChangeEventHandler)global::System.Delegate.Combine(previous, value), previous);
                    }
                    while (current != previous);
                }
                remove {
                    dtCubeInfoRowChangeEventHandler previous = null, current = this.dtCubeInfoRowDeletedHandler;
                    do
                    {
                        previous = current;
                        current = global::System.Threading.Interlocked.CompareExchange<dtCubeInfoRowChangeEventHandler>(ref this.dtCubeInfoRowDeletedHandler, (dtCubeInfoRowChangeEventHandler)global::System.Delegate.Remove(previous, value), previous);
                    }
                    while (current != previous);
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void AdddtCubeInfoRow(dtCubeInfoRow row) {
                this.Rows.Add(row);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public dtCubeInfoRow AdddtCubeInfoRow(string TitreReport, string TitreCube, string Def_Measure_FieldName, string Def_Time_FieldName, string List_Sort_FieldName1, string List_Sort_FieldName2, string List_Sort_FieldName3, string List_Break_FieldName, string Abreviation, short TypeCube, short IdTableCube, string NomCube, short TypeCubeParent, string AbreviationTableCube, string PrimaryKeyTableCube, string NomTableCube, string NomCourtCube, bool DepuisTablesCRM, string SuffixeMesureERP) {
                dtCubeInfoRow rowdtCubeInfoRow = ((dtCubeInfoRow)(this.NewRow()));
                object[] columnValuesArray = new object[] {
                        TitreReport,
                        TitreCube,
                        Def_Measure_FieldName,
                        Def_Time_FieldName,
                        List_Sort_FieldName1,
                        List_Sort_FieldName2,
                        List_Sort_FieldName3,
                        List_Break_FieldName,
                        Abreviation,
                        TypeCube,
                        IdTableCube,
                        NomCube,
                        TypeCubeParent,
                        AbreviationTableCube,
                        PrimaryKeyTableCube,
                        NomTableCube,
                        NomCourtCube,
                        DepuisTablesCRM,
                        SuffixeMesureERP};
                rowdtCubeInfoRow.ItemArray = columnValuesArray;
                this.Rows.Add(rowdtCubeInfoRow);
                return rowdtCubeInfoRow;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public dtCubeInfoRow FindByTypeCube(short TypeCube) {
                return ((dtCubeInfoRow)(this.Rows.Find(new object[] {
                            TypeCube})));
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public override global::System.Data.DataTable Clone() {
                dtCubeInfoDataTable cln = ((dtCubeInfoDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataTable CreateInstance() {
                return new dtCubeInfoDataTable();
            }
        }
    }
}
