/*
 * Sets up a restriction detail for the CUBE domain in which every inherited hook is empty: loading
 * the catalogue and serialising or deserialising filters do nothing.
 */
using System.Windows;

using CalreVo.Kernel;
using CalreVo.Wpf;

using ReflexClient.Common;
using ReflexClient.AppLayer;

namespace ReflexClient.ViewModels
{
	public class VM_AdminDetailRestriction_Cubes : VM_AdminDetailRestriction
	{
		public VM_AdminDetailRestriction_Cubes(claBag p_oBag, ClaAppLayer p_oBaseCliente, byte p_id_env_admin)
			: base(p_oBag, p_oBaseCliente, p_id_env_admin)
		{
			_id_Domaine = eModuleReflex.CUBE;
			_lib_Domaine = _oLocal.GetText(Asy.IdRes, eLocal.QUERIES_ET_CUBES, "CUBES");
		}

		protected override void f_Charger_Catalogue_Heritage()
		{
		}

		protected override void f_Deserialiser_Filtres_Heritage()
		{
		}

		protected override void f_Serialiser_Filtres_Heritage()
		{
		}

		protected override bool f_Tester_Syntaxe_Heritage(eDemandeRequeteSQL p_Demande_Requete)
		{
			// The syntax test always reports failure, without building or running any query.
			return (false);
		}
	}
}
