/*
 * Configuration view model for the groups list, built with its owning list view model and adding
 * nothing to its base.
 */
using ReflexClient.Common;

namespace ReflexClient.ViewModels
{
    public class VM_ListeGroupesConfig : VM_ListeDonneesConfigBase
    {
        public VM_ListeGroupesConfig(
            claBag p_oBag,
            AppLayer.ClaAppLayer p_oBaseCliente,
            VM_ListeGroupes p_VM_Liste) :
            base(p_oBag, p_oBaseCliente, p_VM_Liste)
        {
        }
    }
}
