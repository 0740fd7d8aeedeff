#pragma warning disable 1591
// Generated from the parts' uses of dsDepartemFr0.
namespace ReflexClient.Common {
    
    public partial class dsDepartemFr0 : global::System.Data.DataSet {
        
        public dsDepartemFr0() {
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        public override global::System.Data.DataSet Clone() {
            dsDepartemFr0 cln = ((dsDepartemFr0)(base.Clone()));
            cln.InitVars();
            return cln;
        }
        
        internal void InitVars() {
        }
        
        private void InitClass() {
            this.DataSetName = "dsDepartemFr0";
            this.EnforceConstraints = true;
        }
        
    }
}
#pragma warning restore 1591
