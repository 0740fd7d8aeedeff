#pragma warning disable 1591
// Generated from the parts' uses of dsGroupeUser1.
namespace ReflexClient.Common {
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.ComponentModel.ToolboxItem(true)]
    [global::System.Xml.Serialization.XmlRootAttribute("dsGroupeUser1")]
    [global::System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")]
    public partial class dsGroupeUser1 : global::System.Data.DataSet {
        
        public dsGroupeUser1() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        public override global::System.Data.DataSet Clone() {
            dsGroupeUser1 cln = ((dsGroupeUser1)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        /// <summary>Groupes d'utilisateurs de la liste d'administration (colonnes données par la lecture).</summary>
        public global::System.Data.DataTable crmp_groupe_user {
            get {
                return this.Tables["crmp_groupe_user"];
            }
        }
        
        internal void InitVars() {
        }
        
        private void InitClass() {
            this.DataSetName = "dsGroupeUser1";
            this.EnforceConstraints = true;
            this.Tables.Add("crmp_groupe_user");
        }
        
    }
}
#pragma warning restore 1591
