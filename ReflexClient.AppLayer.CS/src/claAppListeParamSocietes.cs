/*
 * Supplies the list settings for company (SOCIETE) records on top of claAppListeParamRoot. The
 * constructor ties the metadata objects to the SOCIETE schema and sets the parameter file path.
 * Get_New_ListeParam builds a default column layout. The group and field tables start from
 * hard-coded rows, then claAppMetaConfig merges in entries chosen by a bag key.
 */
using ReflexClient.Common;
using static ReflexClient.Common.dsListeConfig;

namespace ReflexClient.AppLayer
{
    public class claAppListeParamSocietes : claAppListeParamRoot
    {
        private claAppMeta _oAppMeta = null;
        private claAppMetaConfig _oAppMeta_Config = null;


        /// <summary>
        /// The base constructor runs before this body, so _oBag and _Id_env, both inherited, are
        /// already available when the two metadata objects are built from them.
        /// </summary>
        public claAppListeParamSocietes(Common.claBag p_oBag, ClaAppLayer p_oBaseCliente) : base(p_oBag, p_oBaseCliente)
        {
            _oAppMeta = new claAppMeta(_oBag, eSchemaTable.SOCIETE);
            _Nom_Fichier = @"Param\Param_Listes_Societes";
            _oAppMeta_Config = new claAppMetaConfig(_oBag, _Id_env, eSchemaTable.SOCIETE);
        }


        /// <summary>
        /// Builds a new default layout from eight SOCIE columns, added in the order listed so
        /// ID_SOCIETE comes first, plus one sort entry on ID_SOCIETE.
        /// </summary>
        public override claXMLListeParamRoot Get_New_ListeParam()
        {
            claXMLListeParamSocietes oListeParam = new claXMLListeParamSocietes();

            this.Ajouter_Champ_New_ListeParam(oListeParam, SOCIE.ID_SOCIETE);
            this.Ajouter_Champ_New_ListeParam(oListeParam, SOCIE.SO_Id);
            this.Ajouter_Champ_New_ListeParam(oListeParam, SOCIE.SO_Societe);
            this.Ajouter_Champ_New_ListeParam(oListeParam, SOCIE.SO_PaysRegion);
            this.Ajouter_Champ_New_ListeParam(oListeParam, SOCIE.SO_Telephone);
            this.Ajouter_Champ_New_ListeParam(oListeParam, SOCIE.SO_Fax);
            this.Ajouter_Champ_New_ListeParam(oListeParam, SOCIE.SO_Portable);
            this.Ajouter_Champ_New_ListeParam(oListeParam, SOCIE.SO_Website);
            this.Ajouter_Tri_New_ListeParam(oListeParam, SOCIE.ID_SOCIETE, 0, true);
            return oListeParam;
        }


        /// <summary>
        /// Starts with one hard-coded Societe group at Position 1 with a localized label, then lets
        /// the config object add the groups registered under Bag_Liste_Groupes_Societe.
        /// </summary>
        public override dtListeGroupeDataTable Get_table_Groupes()
        {
            Common.dsListeConfig.dtListeGroupeRow drNew = null;
            Common.dsListeConfig.dtListeGroupeDataTable dtTableGroupes = new Common.dsListeConfig.dtListeGroupeDataTable();

            drNew = dtTableGroupes.NewdtListeGroupeRow();
            drNew.GroupName = @"Societe";
            drNew.LongName = _oLocal.GetText(Asy.IdRes, "Societe", "dtListeGroupeDataTable");
            drNew.ParentName = string.Empty;
            drNew.Position = 1;
            dtTableGroupes.Rows.Add(drNew);

            // The table is passed by ref, so the call may add rows or even replace the table; the
            // method returns whatever reference it leaves.
            _oAppMeta_Config.ListeParam_Get_table_Groupes(ref dtTableGroupes, string.Empty, "Bag_Liste_Groupes_Societe");

            return dtTableGroupes;
        }

        /// <summary>
        /// Same pattern as Get_table_Groupes for the restriction view: Dossier at Position 1 and
        /// Societe at Position 2 come before the entries added under Bag_Liste_Groupes_Restriction.
        /// </summary>
        public dtListeGroupeDataTable Get_table_Groupes_Restrictions()
        {
            Common.dsListeConfig.dtListeGroupeRow drNew = null;
            Common.dsListeConfig.dtListeGroupeDataTable dtTableGroupes = new Common.dsListeConfig.dtListeGroupeDataTable();

            //****** GROUPES - Détail - Salariés*********************************************************************
            drNew = dtTableGroupes.NewdtListeGroupeRow();
            drNew.GroupName = @"Dossier";
            drNew.LongName = _oLocal.GetText(Asy.IdRes, "Dossier_Salarie", "dtListeGroupeDataTable");
            drNew.ParentName = string.Empty;
            drNew.Position = 1;
            dtTableGroupes.Rows.Add(drNew);

            drNew = dtTableGroupes.NewdtListeGroupeRow();
            drNew.GroupName = @"Societe";
            drNew.LongName = _oLocal.GetText(Asy.IdRes, "Societe", "dtListeGroupeDataTable");
            drNew.ParentName = string.Empty;
            drNew.Position = 2;
            dtTableGroupes.Rows.Add(drNew);

            _oAppMeta_Config.ListeParam_Get_table_Groupes(ref dtTableGroupes, string.Empty, "Bag_Liste_Groupes_Restriction");

            return dtTableGroupes;
        }



        /// <summary>
        /// Fills the shared field table in two steps: the base date and user fields first, then the
        /// SOCIETE metadata fields under Bag_Meta_Champs_Societe.
        /// </summary>
        protected override void Completer_Table_Categories()
        {
            base.f_Completer_table_Champs_Dates_Users(_dsListeConfig.dtListeChamp, true);
            _oAppMeta_Config.ListeParam_Get_table_Champs(_dsListeConfig.dtListeChamp, "Bag_Meta_Champs_Societe");
        }

        protected override void Fill_DataTable_Primaire( dtListeChampDataTable dt_Champs, eDemandeRequeteSQL p_Demande_Requete )
        {
        }

    }
}
