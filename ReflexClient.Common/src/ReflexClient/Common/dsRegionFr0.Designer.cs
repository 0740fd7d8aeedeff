#pragma warning disable 1591
// Generated from the parts' uses of dsRegionFr0.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsRegionFr0")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsRegionFr0 : global::System.Data.DataSet {
        
        public dsRegionFr0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        public override global::System.Data.DataSet Clone() {
            dsRegionFr0 cln = ((dsRegionFr0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
        }
        
        private void InitClass() {
            this.DataSetName = "dsRegionFr0";
            this.EnforceConstraints = true;
        }
        
    }
}
#pragma warning restore 1591
