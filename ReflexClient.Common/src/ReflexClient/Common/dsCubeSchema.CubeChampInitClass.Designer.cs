#pragma warning disable 1591

namespace ReflexClient.Common {
    
    
    public partial class dsCubeSchema : global::System.Data.DataSet {
        public partial class dtCubeChampDataTable : global::System.Data.TypedTableBase<dtCubeChampRow> {
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            private void InitClass() {
                this.columnFieldName = new global::System.Data.DataColumn("FieldName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFieldName);
                this.columnList_LongName = new global::System.Data.DataColumn("List_LongName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnList_LongName);
                this.columnShortName = new global::System.Data.DataColumn("ShortName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnShortName);
                this.columnGroupName = new global::System.Data.DataColumn("GroupName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnGroupName);
                this.columnList_Width = new global::System.Data.DataColumn("List_Width", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnList_Width);
                this.columnList_SumVisible = new global::System.Data.DataColumn("List_SumVisible", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnList_SumVisible);
                this.columnDisplayParent = new global::System.Data.DataColumn("DisplayParent", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDisplayParent);
                this.columnList_GridEnabled = new global::System.Data.DataColumn("List_GridEnabled", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnList_GridEnabled);
                this.columnCube_CatDigits = new global::System.Data.DataColumn("Cube_CatDigits", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCube_CatDigits);
                this.columnList_DecimalDigits = new global::System.Data.DataColumn("List_DecimalDigits", typeof(byte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnList_DecimalDigits);
                this.columnCube_MeasureStyle = new global::System.Data.DataColumn("Cube_MeasureStyle", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCube_MeasureStyle);
                this.columnCube_Operat = new global::System.Data.DataColumn("Cube_Operat", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCube_Operat);
                this.columnCube_OperandA = new global::System.Data.DataColumn("Cube_OperandA", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCube_OperandA);
                this.columnCube_OperandB = new global::System.Data.DataColumn("Cube_OperandB", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCube_OperandB);
                this.columnCube_Expression = new global::System.Data.DataColumn("Cube_Expression", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCube_Expression);
                this.columnList_Id_Style = new global::System.Data.DataColumn("List_Id_Style", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnList_Id_Style);
                this.columnCube_CatStyle = new global::System.Data.DataColumn("Cube_CatStyle", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCube_CatStyle);
                this.columnCube_Colorization = new global::System.Data.DataColumn("Cube_Colorization", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCube_Colorization);
                this.columnCube_DisplayFieldName = new global::System.Data.DataColumn("Cube_DisplayFieldName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCube_DisplayFieldName);
                this.columnCube_LongName = new global::System.Data.DataColumn("Cube_LongName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCube_LongName);
                this.columnCube_Axis = new global::System.Data.DataColumn("Cube_Axis", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCube_Axis);
                this.columnTextTrue = new global::System.Data.DataColumn("TextTrue", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTextTrue);
                this.columnTextFalse = new global::System.Data.DataColumn("TextFalse", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTextFalse);
                this.columnHS_SQLSelect = new global::System.Data.DataColumn("HS_SQLSelect", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnHS_SQLSelect);
                this.columnHS_SQLGroupBy = new global::System.Data.DataColumn("HS_SQLGroupBy", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnHS_SQLGroupBy);
                this.columnHS_SQLJoin = new global::System.Data.DataColumn("HS_SQLJoin", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnHS_SQLJoin);
                this.columnList_Field = new global::System.Data.DataColumn("List_Field", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnList_Field);
                this.columnList_FilterEnabled = new global::System.Data.DataColumn("List_FilterEnabled", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnList_FilterEnabled);
                this.columnCube_SQLSelect = new global::System.Data.DataColumn("Cube_SQLSelect", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCube_SQLSelect);
                this.columnList_SQLSelect = new global::System.Data.DataColumn("List_SQLSelect", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnList_SQLSelect);
                this.columnDisplayTableId = new global::System.Data.DataColumn("DisplayTableId", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDisplayTableId);
                this.columnJoinTableId = new global::System.Data.DataColumn("JoinTableId", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnJoinTableId);
                this.columnMayBeEmpty = new global::System.Data.DataColumn("MayBeEmpty", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnMayBeEmpty);
                this.columnDisplayColumn = new global::System.Data.DataColumn("DisplayColumn", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDisplayColumn);
                this.columnJoinAlias = new global::System.Data.DataColumn("JoinAlias", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnJoinAlias);
                this.columnCube_ParentFieldName = new global::System.Data.DataColumn("Cube_ParentFieldName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCube_ParentFieldName);
                this.columnBoolFieldName = new global::System.Data.DataColumn("BoolFieldName", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBoolFieldName);
                this.columnTextNull = new global::System.Data.DataColumn("TextNull", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTextNull);
                this.columnCodColumn = new global::System.Data.DataColumn("CodColumn", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCodColumn);
                this.columnCube_DecimalDigits = new global::System.Data.DataColumn("Cube_DecimalDigits", typeof(sbyte), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCube_DecimalDigits);
                this.columnTyp_Generique = new global::System.Data.DataColumn("Typ_Generique", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTyp_Generique);
                this.columnCodParent = new global::System.Data.DataColumn("CodParent", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCodParent);
                this.columnCube_Width = new global::System.Data.DataColumn("Cube_Width", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCube_Width);
                this.columnPosition = new global::System.Data.DataColumn("Position", typeof(int), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPosition);
                this.columnList_HeaderText = new global::System.Data.DataColumn("List_HeaderText", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnList_HeaderText);
                this.columnRacineCle = new global::System.Data.DataColumn("RacineCle", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnRacineCle);
                this.columnConsolidation = new global::System.Data.DataColumn("Consolidation", typeof(short), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnConsolidation);
                this.columnStandard = new global::System.Data.DataColumn("Standard", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnStandard);
                this.columnDisplayAlias = new global::System.Data.DataColumn("DisplayAlias", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDisplayAlias);
                this.columnCube_DisplaySQLSelect = new global::System.Data.DataColumn("Cube_DisplaySQLSelect", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCube_DisplaySQLSelect);
                this.columnList_InDisplayTable = new global::System.Data.DataColumn("List_InDisplayTable", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnList_InDisplayTable);
                this.columnConfidentiel = new global::System.Data.DataColumn("Confidentiel", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnConfidentiel);
                this.columnCube_FilterEnabled = new global::System.Data.DataColumn("Cube_FilterEnabled", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCube_FilterEnabled);
                this.columnTranslate_SQL = new global::System.Data.DataColumn("Translate_SQL", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTranslate_SQL);
                this.columnCube_AxisEnabled = new global::System.Data.DataColumn("Cube_AxisEnabled", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnCube_AxisEnabled);
                this.columnExternal = new global::System.Data.DataColumn("External", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnExternal);
                this.columnNotFilledCode = new global::System.Data.DataColumn("NotFilledCode", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnNotFilledCode);
                this.Constraints.Add(new global::System.Data.UniqueConstraint("Constraint1", new global::System.Data.DataColumn[] {
                                this.columnFieldName}, true));
                this.columnFieldName.AllowDBNull = false;
                this.columnFieldName.Unique = true;
                this.columnFieldName.DefaultValue = "";
                this.columnList_LongName.AllowDBNull = false;
                this.columnList_LongName.DefaultValue = "";
                this.columnShortName.AllowDBNull = false;
                this.columnShortName.Caption = "ShortName";
                this.columnShortName.DefaultValue = "";
                this.columnGroupName.AllowDBNull = false;
                this.columnGroupName.DefaultValue = "";
                this.columnList_Width.AllowDBNull = false;
                this.columnList_Width.DefaultValue = ((short)(75));
                this.columnList_SumVisible.AllowDBNull = false;
                this.columnList_SumVisible.DefaultValue = false;
                this.columnDisplayParent.AllowDBNull = false;
                this.columnDisplayParent.DefaultValue = "";
                this.columnList_GridEnabled.AllowDBNull = false;
                this.columnList_GridEnabled.DefaultValue = true;
                this.columnCube_CatDigits.DefaultValue = ((byte)(0));
                this.columnList_DecimalDigits.AllowDBNull = false;
                this.columnList_DecimalDigits.DefaultValue = ((byte)(3));
                this.columnCube_MeasureStyle.AllowDBNull = false;
                this.columnCube_MeasureStyle.DefaultValue = ((short)(0));
                this.columnCube_Operat.AllowDBNull = false;
                this.columnCube_Operat.DefaultValue = "";
                this.columnCube_OperandA.AllowDBNull = false;
                this.columnCube_OperandA.DefaultValue = "";
                this.columnCube_OperandB.AllowDBNull = false;
                this.columnCube_OperandB.DefaultValue = "";
                this.columnCube_Expression.AllowDBNull = false;
                this.columnCube_Expression.DefaultValue = "";
                this.columnList_Id_Style.AllowDBNull = false;
                this.columnList_Id_Style.DefaultValue = ((short)(0));
                this.columnCube_CatStyle.AllowDBNull = false;
                this.columnCube_CatStyle.DefaultValue = ((short)(0));
                this.columnCube_Colorization.AllowDBNull = false;
                this.columnCube_Colorization.DefaultValue = ((short)(1));
                this.columnCube_DisplayFieldName.AllowDBNull = false;
                this.columnCube_DisplayFieldName.DefaultValue = "";
                this.columnCube_LongName.AllowDBNull = false;
                this.columnCube_LongName.DefaultValue = "";
                this.columnCube_Axis.AllowDBNull = false;
                this.columnCube_Axis.DefaultValue = ((short)(0));
                this.columnTextTrue.AllowDBNull = false;
                this.columnTextTrue.DefaultValue = "";
                this.columnTextFalse.AllowDBNull = false;
                this.columnTextFalse.DefaultValue = "";
                this.columnHS_SQLSelect.AllowDBNull = false;
                this.columnHS_SQLSelect.DefaultValue = "";
                this.columnHS_SQLGroupBy.AllowDBNull = false;
                this.columnHS_SQLGroupBy.DefaultValue = "";
                this.columnHS_SQLJoin.AllowDBNull = false;
                this.columnHS_SQLJoin.DefaultValue = "";
                this.columnList_Field.AllowDBNull = false;
                this.columnList_Field.DefaultValue = true;
                this.columnList_FilterEnabled.AllowDBNull = false;
                this.columnList_FilterEnabled.DefaultValue = true;
                this.columnCube_SQLSelect.AllowDBNull = false;
                this.columnCube_SQLSelect.DefaultValue = "";
                this.columnList_SQLSelect.AllowDBNull = false;
                this.columnList_SQLSelect.DefaultValue = "";
                this.columnDisplayTableId.AllowDBNull = false;
                this.columnDisplayTableId.DefaultValue = ((short)(0));
                this.columnJoinTableId.AllowDBNull = false;
                this.columnJoinTableId.DefaultValue = ((short)(0));
                this.columnMayBeEmpty.AllowDBNull = false;
                this.columnMayBeEmpty.DefaultValue = false;
                this.columnDisplayColumn.AllowDBNull = false;
                this.columnDisplayColumn.DefaultValue = "";
                this.columnJoinAlias.AllowDBNull = false;
                this.columnJoinAlias.DefaultValue = "";
                this.columnCube_ParentFieldName.AllowDBNull = false;
                this.columnCube_ParentFieldName.DefaultValue = "";
                this.columnBoolFieldName.AllowDBNull = false;
                this.columnBoolFieldName.DefaultValue = "";
                this.columnTextNull.AllowDBNull = false;
                this.columnTextNull.DefaultValue = "abTxt_Empty";
                this.columnCodColumn.AllowDBNull = false;
                this.columnCodColumn.DefaultValue = "";
                this.columnCube_DecimalDigits.DefaultValue = ((sbyte)(-1));
                this.columnTyp_Generique.DefaultValue = "";
                this.columnCodParent.AllowDBNull = false;
                this.columnCodParent.DefaultValue = "";
                this.columnCube_Width.DefaultValue = ((short)(-1));
                this.columnList_HeaderText.DefaultValue = "abTxt_Empty";
                this.columnRacineCle.DefaultValue = "";
                this.columnConsolidation.AllowDBNull = false;
                this.columnConsolidation.DefaultValue = ((short)(1));
                this.columnStandard.AllowDBNull = false;
                this.columnDisplayAlias.AllowDBNull = false;
                this.columnCube_DisplaySQLSelect.DefaultValue = "";
                this.columnList_InDisplayTable.AllowDBNull = false;
                this.columnList_InDisplayTable.DefaultValue = false;
                this.columnConfidentiel.AllowDBNull = false;
                this.columnConfidentiel.DefaultValue = false;
                this.columnCube_FilterEnabled.AllowDBNull = false;
                this.columnCube_FilterEnabled.DefaultValue = true;
                this.columnTranslate_SQL.DefaultValue = false;
                this.columnCube_AxisEnabled.DefaultValue = true;
                this.columnExternal.DefaultValue = false;
                this.columnNotFilledCode.DefaultValue = "";
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public dtCubeChampRow NewdtCubeChampRow() {
                return ((dtCubeChampRow)(this.NewRow()));
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new dtCubeChampRow(builder);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override global::System.Type GetRowType() {
                return typeof(dtCubeChampRow);
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanged(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanged(e);
                if ((this.dtCubeChampRowChanged != null)) {
                    this.dtCubeChampRowChanged(this, new dtCubeChampRowChangeEvent(((dtCubeChampRow)(e.Row)), e.Action));
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowChanging(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowChanging(e);
                if ((this.dtCubeChampRowChanging != null)) {
                    this.dtCubeChampRowChanging(this, new dtCubeChampRowChangeEvent(((dtCubeChampRow)(e.Row)), e.Action));
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleted(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleted(e);
                if ((this.dtCubeChampRowDeletedHandler != null)) {
                    this.dtCubeChampRowDeletedHandler(this, new dtCubeChampRowChangeEvent(((dtCubeChampRow)(e.Row)), e.Action));
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected override void OnRowDeleting(global::System.Data.DataRowChangeEventArgs e) {
                base.OnRowDeleting(e);
                if ((this.dtCubeChampRowDeletingHandler != null)) {
                    this.dtCubeChampRowDeletingHandler(this, new dtCubeChampRowChangeEvent(((dtCubeChampRow)(e.Row)), e.Action));
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void RemovedtCubeChampRow(dtCubeChampRow row) {
                this.Rows.Remove(row);
            }
        }
    }
}

#pragma warning restore 1591
