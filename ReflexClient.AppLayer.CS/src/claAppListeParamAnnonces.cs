/*
 * Sets up the list parameters for announcements. The constructor sets the file name to
 * "ListesAnnonces". A new parameter set is built by hand with four columns and one sort. The group
 * table holds a single top-level tooltip group. Field categories come only from the shared
 * date/user and calendar-duration helpers, because Fill_DataTable_Primaire adds nothing.
 */
using ReflexClient.Common;
using CalreVo.Kernel;

namespace ReflexClient.AppLayer
{
	public class claAppListeParamAnnonces : claAppListeParamRoot
	{
		public claAppListeParamAnnonces(claBag p_oBag, ClaAppLayer p_oBaseCliente) : base(p_oBag, p_oBaseCliente)
		{
			_Nom_Fichier = "ListesAnnonces";
		}

		public override void Initialiser()
		{
			base.Initialiser();
		}

		public override claXMLListeParamRoot Get_New_ListeParam()
		{
			var r_ListeParam = new claXMLListeParamAnnonces();

			// Each column constant is added in its own call. The sort below reuses
			// c_Col_NumAgence, so the sort column is also one of the listed fields.
			Ajouter_Champ_New_ListeParam(r_ListeParam, claXMLListeParamAnnonces.c_Col_Numannonce);
			Ajouter_Champ_New_ListeParam(r_ListeParam, claXMLListeParamAnnonces.c_Col_NumAgence);
			Ajouter_Champ_New_ListeParam(r_ListeParam, claXMLListeParamAnnonces.c_Col_RefCollegue);
			Ajouter_Champ_New_ListeParam(r_ListeParam, claXMLListeParamAnnonces.c_Col_NumDevise);
			Ajouter_Tri_New_ListeParam(r_ListeParam, claXMLListeParamAnnonces.c_Col_NumAgence, 0, true);
			return r_ListeParam;
		}

		public override dsListeConfig.dtListeGroupeDataTable Get_table_Groupes()
		{
			var dt_Groupes = new dsListeConfig.dtListeGroupeDataTable();
			dsListeConfig.dtListeGroupeRow dr_Groupes = null;

			//---------------------- entete
			dr_Groupes = dt_Groupes.NewdtListeGroupeRow();

			dr_Groupes.GroupName = "Info_bulle";
			dr_Groupes.LongName = _oLocal.GetText(Asy.IdRes, "G27_BULLE_Long", "Information");
			dr_Groupes.ParentName = "";
			dr_Groupes.Position = 1;
			dt_Groupes.Rows.Add(dr_Groupes);

			return dt_Groupes;
		}
		protected override void Completer_Table_Categories()
		{
			f_Completer_table_Champs_Dates_Users(_dsListeConfig.dtListeChamp, true);
			f_Completer_table_Champs_Duree_calendrier(_dsListeConfig.dtListeChamp);
		}

		protected override void Fill_DataTable_Primaire(dsListeConfig.dtListeChampDataTable dt_Champs, eDemandeRequeteSQL p_Demande_Requete)
		{
		}


	}
}
