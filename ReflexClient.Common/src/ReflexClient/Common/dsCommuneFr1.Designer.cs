#pragma warning disable 1591
// Generated from the parts' uses of dsCommuneFr1.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsCommuneFr1")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsCommuneFr1 : global::System.Data.DataSet {
        
        private crmp_commune_frDataTable tablecrmp_commune_fr;
        
        [global::System.ComponentModel.Browsable(false)]
        [global::System.ComponentModel.DesignerSerializationVisibility(global::System.ComponentModel.DesignerSerializationVisibility.Content)]
        public crmp_commune_frDataTable crmp_commune_fr {
            get {
                return this.tablecrmp_commune_fr;
            }
        }
        
        public dsCommuneFr1() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        public override global::System.Data.DataSet Clone() {
            dsCommuneFr1 cln = ((dsCommuneFr1)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
            this.tablecrmp_commune_fr = ((crmp_commune_frDataTable)(base.Tables["crmp_commune_fr"]));
            if ((this.tablecrmp_commune_fr != null)) {
                this.tablecrmp_commune_fr.InitVars();
            }
        }
        
        private void InitClass() {
            this.DataSetName = "dsCommuneFr1";
            this.EnforceConstraints = true;
            this.tablecrmp_commune_fr = new crmp_commune_frDataTable();
            base.Tables.Add(this.tablecrmp_commune_fr);
        }
        
        
        public partial class crmp_commune_frDataTable : global::System.Data.TypedTableBase<crmp_commune_frRow> {
            private global::System.Data.DataColumn columnville;
            
            public global::System.Data.DataColumn villeColumn {
                get {
                    return this.columnville;
                }
            }
            
            private global::System.Data.DataColumn columncode_postal;
            
            public global::System.Data.DataColumn code_postalColumn {
                get {
                    return this.columncode_postal;
                }
            }
            
            private global::System.Data.DataColumn columnligne;
            
            public global::System.Data.DataColumn ligneColumn {
                get {
                    return this.columnligne;
                }
            }
            
            
            public crmp_commune_frDataTable() {
                this.TableName = "crmp_commune_fr";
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
            
            public crmp_commune_frRow this[int index] {
                get {
                    return ((crmp_commune_frRow)(this.Rows[index]));
                }
            }
            
            public void Addcrmp_commune_frRow(crmp_commune_frRow row) {
                this.Rows.Add(row);
            }
            
            public crmp_commune_frRow Newcrmp_commune_frRow() {
                return ((crmp_commune_frRow)(this.NewRow()));
            }
            
            public override global::System.Data.DataTable Clone() {
                crmp_commune_frDataTable cln = ((crmp_commune_frDataTable)(base.Clone()));
                cln.InitVars();
                return cln;
            }
            
            protected override global::System.Data.DataTable CreateInstance() {
                return new crmp_commune_frDataTable();
            }
            
            internal void InitVars() {
                this.columnville = base.Columns["ville"];
                this.columncode_postal = base.Columns["code_postal"];
                this.columnligne = base.Columns["ligne"];
            }
            
            private void InitClass() {
                this.columnville = new global::System.Data.DataColumn("ville", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnville);
                this.columncode_postal = new global::System.Data.DataColumn("code_postal", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columncode_postal);
                this.columnligne = new global::System.Data.DataColumn("ligne", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnligne);
            }
            
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new crmp_commune_frRow(builder);
            }
            
            protected override global::System.Type GetRowType() {
                return typeof(crmp_commune_frRow);
            }
        }
        
        public partial class crmp_commune_frRow : global::System.Data.DataRow {
            public string ville {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_commune_fr.villeColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ville\' in table \'crmp_commune_fr\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_commune_fr.villeColumn] = value;
                }
            }
            
            public string code_postal {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_commune_fr.code_postalColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'code_postal\' in table \'crmp_commune_fr\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_commune_fr.code_postalColumn] = value;
                }
            }
            
            public string ligne {
                get {
                    try {
                        return ((string)(this[this.tablecrmp_commune_fr.ligneColumn]));
                    }
                    catch (global::System.InvalidCastException e) {
                        throw new global::System.Data.StrongTypingException("The value for column \'ligne\' in table \'crmp_commune_fr\' is DBNull.", e);
                    }
                }
                set {
                    this[this.tablecrmp_commune_fr.ligneColumn] = value;
                }
            }
            
            
            private crmp_commune_frDataTable tablecrmp_commune_fr;
            
            internal crmp_commune_frRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                this.tablecrmp_commune_fr = ((crmp_commune_frDataTable)(this.Table));
            }
        }
    }
}
#pragma warning restore 1591
