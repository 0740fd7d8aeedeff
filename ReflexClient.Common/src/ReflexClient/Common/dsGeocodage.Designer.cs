#pragma warning disable 1591
// Generated from the parts' uses of dsGeocodage.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsGeocodage")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsGeocodage : global::System.Data.DataSet {
        
        public dsGeocodage() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        public override global::System.Data.DataSet Clone() {
            dsGeocodage cln = ((dsGeocodage)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
        }
        
        private void InitClass() {
            this.DataSetName = "dsGeocodage";
            this.EnforceConstraints = true;
        }
        
    }
}
#pragma warning restore 1591
