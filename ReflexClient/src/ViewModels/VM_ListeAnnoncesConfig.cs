/*
 * Adds a date condition to the quick-filter SQL unless the config asks to include past entries.
 */
using System;
using CalreVo.Kernel;
using ReflexClient.Common;

namespace ReflexClient.ViewModels
{
    public class VM_ListeAnnoncesConfig : VM_ListeDonneesConfigBase
	{



		public VM_ListeAnnoncesConfig(claBag p_oBag, ReflexClient.AppLayer.ClaAppLayer p_oBaseCliente, VM_ListeAnnonces p_VM_Liste)
            : base(p_oBag, p_oBaseCliente, p_VM_Liste)
		{
		}
		

        /// <summary>
        /// Appends with addAnd to the caller's filter. When chk_passe is false, rows whose date4 is
        /// before today are excluded. The cast throws if Model is not an ads config.
        /// </summary>
        public void Construire_SQL_Filtres_rapides(ref string p_filtre)
        {
            //prendre en compte quelquesoit la validité

                if (!((Models.modelListeAnnoncesConfig)Model).chk_passe)
                {
                    SqlTools.addAnd(ref p_filtre, "tb3.ALL_date4 >= " + DateTimeTools.DateToSQLServer(DateTime.Today) + " ");
                }
            

        
        }



    }
}
