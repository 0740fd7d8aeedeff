/*
 * Settings sub-view-model of VM_ListeSocietes that adds no members and passes its arguments,
 * including the parent list view-model, to the base.
 */
using System.Windows;

namespace ReflexClient.ViewModels
{
	public class VM_ListeSocietesConfig : VM_ListeDonneesConfigBase
	{
		#region Constructeur


		public VM_ListeSocietesConfig(ReflexClient.Common.claBag p_oBag, ReflexClient.AppLayer.ClaAppLayer p_oBaseCliente, VM_ListeSocietes p_VM_Liste)
			: base(p_oBag, p_oBaseCliente, p_VM_Liste)
		{
		}

		#endregion
	}
}
