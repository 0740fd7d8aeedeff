#pragma warning disable 1591
// Generated from the parts' uses of dsMetaList0.
namespace ReflexClient.Common {
    
    public partial class dsMetaList0 : global::System.Data.DataSet {
        
        public dsMetaList0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        public override global::System.Data.DataSet Clone() {
            dsMetaList0 cln = ((dsMetaList0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
        }
        
        private void InitClass() {
            this.DataSetName = "dsMetaList0";
            this.EnforceConstraints = true;
        }
        
    }
}
#pragma warning restore 1591
