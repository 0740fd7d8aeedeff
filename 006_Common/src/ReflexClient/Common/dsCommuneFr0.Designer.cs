#pragma warning disable 1591
// Generated from the parts' uses of dsCommuneFr0.
namespace ReflexClient.Common {
    
    public partial class dsCommuneFr0 : global::System.Data.DataSet {
        
        public dsCommuneFr0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        public override global::System.Data.DataSet Clone() {
            dsCommuneFr0 cln = ((dsCommuneFr0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
        }
        
        private void InitClass() {
            this.DataSetName = "dsCommuneFr0";
            this.EnforceConstraints = true;
        }
        
    }
}
#pragma warning restore 1591
