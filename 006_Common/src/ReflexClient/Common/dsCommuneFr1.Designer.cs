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
        }
        
        private void InitClass() {
            this.DataSetName = "dsCommuneFr1";
            this.EnforceConstraints = true;
        }
        
    }
}
#pragma warning restore 1591
