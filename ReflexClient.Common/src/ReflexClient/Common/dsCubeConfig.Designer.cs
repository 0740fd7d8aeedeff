using System;
using System.Data;
using System.Diagnostics;
using System.Xml.Serialization;
using System.CodeDom.Compiler;
using System.Collections.Generic;


namespace ReflexClient.Common
{
    public partial class dsCubeConfig : DataSet
    {
        [Serializable()]
        [XmlSchemaProvider("GetTypedTableSchema")]
        public partial class dtCubeMesureSelectDataTable : TypedTableBase<dtCubeMesureSelectRow>
        {
            private DataColumn columnCubeName;

            private DataColumn columnFieldName_Gen;

            private DataColumn columnFieldName_Typ;

            private DataColumn columnPosition;

            private DataColumn columnIsCalc_Main;

            private DataColumn columnCubeName_OperandA;

            private DataColumn columnCubeName_OperandB;

            private DataColumn columnVisible;

            private DataColumn columnIsCalc_Typ;

            private DataColumn columnLongName;

            private DataColumn columnIsSelectedInGraph;

            private DataColumn columnid_Style;

            private DataColumn columnExternal;

            private DataColumn columnExternalDatamart;



            private dtCubeMesureSelectRowChangeEventHandler dtCubeMesureSelectRowChangingHandler;

            private dtCubeMesureSelectRowChangeEventHandler dtCubeMesureSelectRowChangedHandler;

            private dtCubeMesureSelectRowChangeEventHandler dtCubeMesureSelectRowDeletingHandler;

            private dtCubeMesureSelectRowChangeEventHandler dtCubeMesureSelectRowDeletedHandler;

            public dtCubeMesureSelectRow AddNewRow(string p_CubeName, int p_Position)
            {
                dtCubeMesureSelectRow rowdtCubeMesureSelectRow = (dtCubeMesureSelectRow)this.NewRow();
                if (this.Rows.Contains(p_CubeName))
                {
                    return null;
                }
                rowdtCubeMesureSelectRow.CubeName = p_CubeName;
                rowdtCubeMesureSelectRow.Position = p_Position;
                rowdtCubeMesureSelectRow.FieldName_Gen = System.String.Empty;
                rowdtCubeMesureSelectRow.FieldName_Typ = System.String.Empty;
                rowdtCubeMesureSelectRow.LongName = System.String.Empty;
                rowdtCubeMesureSelectRow.IsCalc_Main = false;
                rowdtCubeMesureSelectRow.IsCalc_Typ = false;
                rowdtCubeMesureSelectRow.CubeName_OperandA = System.String.Empty;
                rowdtCubeMesureSelectRow.CubeName_OperandB = System.String.Empty;
                rowdtCubeMesureSelectRow.Visible = true;
                rowdtCubeMesureSelectRow.IsSelectedInGraph = false;
                rowdtCubeMesureSelectRow.id_Style = 0;
                rowdtCubeMesureSelectRow.External = false;
                rowdtCubeMesureSelectRow.ExternalDatamart = false;
                this.Rows.Add(rowdtCubeMesureSelectRow);
                return rowdtCubeMesureSelectRow;
            }

            public string GetNewCubeName()
            {
                int i = -1;
                string l_name = "N°";
                string cname = null;
                do
                {
                    i++;
                    cname = l_name + i.ToString();
                }
                while (this.FindByCubeName(cname) != null);
                return cname;
            }

            public void SetDefaultMeasure(string p_FieldName)
            {
                this.Clear();
                dtCubeMesureSelectRow rowNew = this.AddNewRow("Effectif", 0);
                rowNew.FieldName_Typ = p_FieldName;
            }

            public List<dtCubeMesureSelectRow> FindByAnyFieldName(string p_FieldName)
            {
                List<dtCubeMesureSelectRow> list = new List<dtCubeMesureSelectRow>();
                foreach (dtCubeMesureSelectRow row in this.Rows)
                {
                    if (string.Compare(row.FieldName_Typ,p_FieldName,true)==0)
                    {
                        list.Add(row);
                    }
                    else if (string.Compare(row.FieldName_Gen,p_FieldName,true)==0)
                    {
                        list.Add(row);
                    }
                }
                return list;
            }

            public List<dtCubeMesureSelectRow> FindByFieldNames(string p_FieldName_Typ, string p_FieldName_Gen)
            {
                List<dtCubeMesureSelectRow> list = new List<dtCubeMesureSelectRow>();
                foreach (dtCubeMesureSelectRow row in this.Rows)
                {
                    if (string.Compare(row.FieldName_Typ,p_FieldName_Typ,true)==0 && string.Compare(row.FieldName_Gen,p_FieldName_Gen,true)==0)
                    {
                        list.Add(row);
                    }
                }
                return list;
            }

            public string GetFirstCubeName()
            {
                dtCubeMesureSelectRow[] l_mesureTable = ((dtCubeMesureSelectRow[])(this.Select("", PositionColumn.ColumnName)));
                if (l_mesureTable.Length != 0)
                {
                    return l_mesureTable[0].CubeName;
                }
                return "";
            }

            public System.Collections.Generic.List<string> Get_SelectedInGraph_MeasureList()
            {
                List<string> lst = new List<string>();
                System.Data.DataRow[] l_Rows = this.Select(this.IsSelectedInGraphColumn.ColumnName + " = 1", PositionColumn.ColumnName);
                for (int i = 0; i < l_Rows.Length; i++)
                {
                    dtCubeMesureSelectRow rowCube = (dtCubeMesureSelectRow)l_Rows[i];
                    lst.Add(rowCube.CubeName);
                }
                return lst;
            }

            public bool Exists_CubeName(string p_CubeName)
            {
                return !(this.FindByCubeName(p_CubeName) is null);
            }

            public bool Exists_FieldNames(string p_FieldName_Typ, string p_FieldName_Gen)
            {
                return this.FindByFieldNames(p_FieldName_Typ, p_FieldName_Gen).Count > 0;
            }

            public bool Contains_OnlyGen_WithSameTyp()
            {
                string l_fieldNameTyp = "";
                if (this.Rows.Count == 0)
                {
                    return false;
                }
                System.Data.DataRow[] l_Rows = this.Select(VisibleColumn.ColumnName + " = 1");
                for (int i = 0; i < l_Rows.Length; i++)
                {
                    dtCubeMesureSelectRow rowCube = (dtCubeMesureSelectRow)l_Rows[i];
                    if (rowCube.FieldName_Gen.Length <= 0)
                    {
                        return false;
                    }
                    if (l_fieldNameTyp.Length == 0)
                    {
                        l_fieldNameTyp = rowCube.FieldName_Typ;
                    }
                    else if (l_fieldNameTyp != rowCube.FieldName_Typ)
                    {
                        return false;
                    }
                }
                return true;
            }

            public void RAZGraphSelection()
            {
                foreach (dtCubeMesureSelectRow row in this.Rows)
                {
                    row.IsSelectedInGraph = false;
                }
            }

            public void SelectInGraph(string p_CubeName, bool p_IsSelected)
            {
                dtCubeMesureSelectRow cubeRow = FindByCubeName(p_CubeName);
                if (cubeRow != null)
                {
                    cubeRow.IsSelectedInGraph = p_IsSelected;
                }
            }

            public bool IsSelectedInGraph(string p_CubeName)
            {
                dtCubeMesureSelectRow cubeRow = FindByCubeName(p_CubeName);
                return cubeRow != null && cubeRow.IsSelectedInGraph;
            }
        }

        public partial class dtCubeMesureSelectRow : DataRow
        {
            [DebuggerNonUserCode()]
            [GeneratedCode("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool ExternalDatamart
            {
                get
                {
                    try
                    {
                        return ((bool)(this[this.tabledtCubeMesureSelect.ExternalDatamartColumn]));
                    }
                    catch (InvalidCastException e)
                    {
                        throw new StrongTypingException("Arrow_NotAllowNull", e);
                    }
                }

                set
                {
                    this[this.tabledtCubeMesureSelect.ExternalDatamartColumn] = value;
                }
            }


            [DebuggerNonUserCode()]
            [GeneratedCode("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsFieldName_GenNull()
            {
                return this.IsNull(this.tabledtCubeMesureSelect.FieldName_GenColumn);
            }

            [DebuggerNonUserCode()]
            [GeneratedCode("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetFieldName_GenNull()
            {
                this[this.tabledtCubeMesureSelect.FieldName_GenColumn] = Convert.DBNull;
            }

            [DebuggerNonUserCode()]
            [GeneratedCode("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsFieldName_TypNull()
            {
                return this.IsNull(this.tabledtCubeMesureSelect.FieldName_TypColumn);
            }

            [DebuggerNonUserCode()]
            [GeneratedCode("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetFieldName_TypNull()
            {
                this[this.tabledtCubeMesureSelect.FieldName_TypColumn] = Convert.DBNull;
            }

            [DebuggerNonUserCode()]
            [GeneratedCode("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsPositionNull()
            {
                return this.IsNull(this.tabledtCubeMesureSelect.PositionColumn);
            }

            [DebuggerNonUserCode()]
            [GeneratedCode("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetPositionNull()
            {
                this[this.tabledtCubeMesureSelect.PositionColumn] = Convert.DBNull;
            }

            [DebuggerNonUserCode()]
            [GeneratedCode("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsIsCalc_MainNull()
            {
                return this.IsNull(this.tabledtCubeMesureSelect.IsCalc_MainColumn);
            }

            [DebuggerNonUserCode()]
            [GeneratedCode("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetIsCalc_MainNull()
            {
                this[this.tabledtCubeMesureSelect.IsCalc_MainColumn] = Convert.DBNull;
            }

            [DebuggerNonUserCode()]
            [GeneratedCode("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsCubeName_OperandANull()
            {
                return this.IsNull(this.tabledtCubeMesureSelect.CubeName_OperandAColumn);
            }

            [DebuggerNonUserCode()]
            [GeneratedCode("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetCubeName_OperandANull()
            {
                this[this.tabledtCubeMesureSelect.CubeName_OperandAColumn] = Convert.DBNull;
            }

            [DebuggerNonUserCode()]
            [GeneratedCode("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsCubeName_OperandBNull()
            {
                return this.IsNull(this.tabledtCubeMesureSelect.CubeName_OperandBColumn);
            }

            [DebuggerNonUserCode()]
            [GeneratedCode("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetCubeName_OperandBNull()
            {
                this[this.tabledtCubeMesureSelect.CubeName_OperandBColumn] = Convert.DBNull;
            }

            [DebuggerNonUserCode()]
            [GeneratedCode("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsVisibleNull()
            {
                return this.IsNull(this.tabledtCubeMesureSelect.VisibleColumn);
            }

            [DebuggerNonUserCode()]
            [GeneratedCode("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetVisibleNull()
            {
                this[this.tabledtCubeMesureSelect.VisibleColumn] = Convert.DBNull;
            }

            [DebuggerNonUserCode()]
            [GeneratedCode("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsIsCalc_TypNull()
            {
                return this.IsNull(this.tabledtCubeMesureSelect.IsCalc_TypColumn);
            }

            [DebuggerNonUserCode()]
            [GeneratedCode("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetIsCalc_TypNull()
            {
                this[this.tabledtCubeMesureSelect.IsCalc_TypColumn] = Convert.DBNull;
            }

            [DebuggerNonUserCode()]
            [GeneratedCode("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsLongNameNull()
            {
                return this.IsNull(this.tabledtCubeMesureSelect.LongNameColumn);
            }

            [DebuggerNonUserCode()]
            [GeneratedCode("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetLongNameNull()
            {
                this[this.tabledtCubeMesureSelect.LongNameColumn] = Convert.DBNull;
            }

            [DebuggerNonUserCode()]
            [GeneratedCode("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsIsSelectedInGraphNull()
            {
                return this.IsNull(this.tabledtCubeMesureSelect.IsSelectedInGraphColumn);
            }

            [DebuggerNonUserCode()]
            [GeneratedCode("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetIsSelectedInGraphNull()
            {
                this[this.tabledtCubeMesureSelect.IsSelectedInGraphColumn] = Convert.DBNull;
            }

            [DebuggerNonUserCode()]
            [GeneratedCode("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool Isid_StyleNull()
            {
                return this.IsNull(this.tabledtCubeMesureSelect.id_StyleColumn);
            }

            [DebuggerNonUserCode()]
            [GeneratedCode("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void Setid_StyleNull()
            {
                this[this.tabledtCubeMesureSelect.id_StyleColumn] = Convert.DBNull;
            }

            [DebuggerNonUserCode()]
            [GeneratedCode("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsExternalNull()
            {
                return this.IsNull(this.tabledtCubeMesureSelect.ExternalColumn);
            }

            [DebuggerNonUserCode()]
            [GeneratedCode("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetExternalNull()
            {
                this[this.tabledtCubeMesureSelect.ExternalColumn] = Convert.DBNull;
            }

            [DebuggerNonUserCode()]
            [GeneratedCode("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public bool IsExternalDatamartNull()
            {
                return this.IsNull(this.tabledtCubeMesureSelect.ExternalDatamartColumn);
            }


            [DebuggerNonUserCode()]
            [GeneratedCode("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public void SetExternalDatamartNull()
            {
                this[this.tabledtCubeMesureSelect.ExternalDatamartColumn] = Convert.DBNull;
            }
        }
    }
}
