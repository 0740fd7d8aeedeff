/*
 * An absence list whose Config is a modelListeAbsencesConfig. Because AcceptChanges is hidden with
 * new, the Config snapshot is taken only when it is called through this type.
 */
using ReflexClient.Common;


namespace ReflexClient.Models
{
   public class modelListeAbsences : modelListeBase
    {
        public modelListeAbsences()
        {
            _back_Config = new modelListeAbsencesConfig();
        }

        [NoChangeControl]
        public new modelListeAbsencesConfig Config
        {
            get { return (modelListeAbsencesConfig)_back_Config; }
            set { SetProperty(ref _back_Config, value); }
        }
        public new void AcceptChanges()
        {
            base.AcceptChanges();
            this.Config.AcceptChanges();
        }
    }

}
