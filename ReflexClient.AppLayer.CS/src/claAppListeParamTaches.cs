/*
 * Supplies the list settings for task (TACHE) records on top of claAppListeParamRoot, in the same
 * steps as the company list class. The constructor creates config objects and sets the parameter
 * file path. Initialiser reads the TACHE entity schema after the base initialisation. The
 * overrides build default columns, groups and fields. Group positions are partly fixed and partly
 * computed after the config call merges its own groups, and one group is added only when the
 * user's profile allows it.
 */
using System;

using ReflexClient.AppLayer;
using ReflexClient.Common;
using static ReflexClient.Common.dsListeConfig;



namespace ReflexClient.AppLayer
{
    public class claAppListeParamTaches : claAppListeParamRoot
    {
        private claAppMetaConfig _oAppMeta_Config = null;
        private claAppMetaConfig _oAppMeta_Config_Servitudes = null;


        /// <summary>
        /// Creates one claAppMetaConfig per schema, TACHE and TACHE_SERVITUDE, both using the
        /// inherited environment id that the base constructor has already made available.
        /// </summary>
        public claAppListeParamTaches(Common.claBag p_oBag, ClaAppLayer p_oBaseCliente): base(p_oBag,p_oBaseCliente)
        {
            _oAppMeta_Config = new claAppMetaConfig(_oBag, _Id_env, eSchemaTable.TACHE);
            _oAppMeta_Config_Servitudes = new claAppMetaConfig(_oBag, _Id_env, eSchemaTable.TACHE_SERVITUDE);
            _Nom_Fichier = @"Param\Param_Listes_Taches";
        }

        /// <summary>
        /// Base initialisation comes first, so whatever it prepares is in place before the task
        /// schema file is loaded.
        /// </summary>
        public override void Initialiser()
        {
            base.Initialiser();
            base.f_Schema_Lire_Fichier_XML_Entite(eSchemaTable.TACHE);
        }


        /// <summary>
        /// The default layout has nine task columns in the listed order and is sorted on DateDebut;
        /// dt_DateDebut_Local and DateDebut are added as two separate columns.
        /// </summary>
        public override claXMLListeParamRoot Get_New_ListeParam()
        {
            claXMLListeParamTaches oListeParam = new claXMLListeParamTaches();

            this.Ajouter_Champ_New_ListeParam(oListeParam, TACHE.dt_DateDebut_Local);
            this.Ajouter_Champ_New_ListeParam(oListeParam, TACHE.Sujet);
            this.Ajouter_Champ_New_ListeParam(oListeParam, TACHE.Classification);
            this.Ajouter_Champ_New_ListeParam(oListeParam, TACHE.TacheType);
            this.Ajouter_Champ_New_ListeParam(oListeParam, TACHE.Nom_Users_Destinataire);
            this.Ajouter_Champ_New_ListeParam(oListeParam, TACHE.Nom_Users_Relatif);
            this.Ajouter_Champ_New_ListeParam(oListeParam, TACHE.PriorityTache);
            this.Ajouter_Champ_New_ListeParam(oListeParam, TACHE.StatusTache);
            this.Ajouter_Champ_New_ListeParam(oListeParam, TACHE.DateDebut);
            this.Ajouter_Tri_New_ListeParam(oListeParam, TACHE.DateDebut, 0, true);

            return oListeParam;
        }


        /// <summary>
        /// Fixed groups come first with hand-set positions: Dossier and Contact share Position 1
        /// and Classification has 2. The config groups under Bag_Liste_Groupes_Tache_Tous follow.
        /// Type and the optional grouped-offer group go last, after the highest position present.
        /// </summary>
        public override dtListeGroupeDataTable Get_table_Groupes()
        {
            int iNb = 0;
            Common.dsListeConfig.dtListeGroupeRow drNew = null;
            dtListeGroupeDataTable dtTableGroupes =   new Common.dsListeConfig.dtListeGroupeDataTable();

            //****** GROUPES - Détail - Dossiers*******************
            drNew = dtTableGroupes.NewdtListeGroupeRow();
            drNew.GroupName = @"Dossier";
            drNew.LongName = _oLocal.GetText(Asy.IdRes, "Dossier_Salarie", "dtListeGroupeDataTable");
            drNew.Position = 1;
            drNew.ParentName = string.Empty;
            dtTableGroupes.Rows.Add(drNew);


            //****** GROUPES - Détail - Contacts*********************
            drNew = dtTableGroupes.NewdtListeGroupeRow();
            drNew.GroupName = @"Contact";
            drNew.LongName = _oLocal.GetText(Asy.IdRes, "Contact", "dtListeGroupeDataTable");
            drNew.Position = 1;
            drNew.ParentName = string.Empty;
            dtTableGroupes.Rows.Add(drNew);


            //****** GROUPES - CLASSIFICATION**************************
            drNew = dtTableGroupes.NewdtListeGroupeRow();
            drNew.GroupName = @"Classification";
            drNew.LongName = _oLocal.GetText(Asy.IdRes, "Classification", "dtListeGroupeDataTable");
            drNew.Position = 2;
            drNew.ParentName = string.Empty;
            dtTableGroupes.Rows.Add(drNew);

            _oAppMeta_Config.ListeParam_Get_table_Groupes(ref dtTableGroupes, string.Empty, "Bag_Liste_Groupes_Tache_Tous");
            // Later groups are numbered from the current maximum so they come after every existing
            // position. For example, if the highest Position is 5, Type gets 6 and Offre Groupée
            // gets 7. The cast assumes an int Position column and at least one row, which the
            // three rows above supply as long as the ref call keeps them.
            iNb = (int)dtTableGroupes.Compute("MAX(Position)", string.Empty);

            drNew = dtTableGroupes.NewdtListeGroupeRow();
            drNew.GroupName = @"Type";
            drNew.LongName = _oLocal.GetText(Asy.IdRes, "Tache_Groupe3", "dtListeGroupeDataTable");
            drNew.Position = ++iNb;
            drNew.ParentName = string.Empty;
            dtTableGroupes.Rows.Add(drNew);


            //****** GROUPES - Détail - Offre Groupée *********************
            if (_oBag.UserInfo.Profil_Autorise_Acces_Module(eModuleCRM.OFFRE_GROUPEE))
            {
                drNew = dtTableGroupes.NewdtListeGroupeRow();
                drNew.GroupName = @"TACHE.Offre Groupée";
                drNew.LongName = _oLocal.GetText(Asy.IdRes, "Offre_Groupée_Titre", "dtListeGroupeDataTable");
                drNew.Position = ++iNb;
                drNew.ParentName = string.Empty;
                dtTableGroupes.Rows.Add(drNew);
            }

            return dtTableGroupes;
        }





        /// <summary>
        /// Same two-step fill as for companies, but false is passed to the date and user helper,
        /// followed by the task metadata fields under Bag_Meta_Champs_Tache.
        /// </summary>
        protected override void Completer_Table_Categories()
        {
            base.f_Completer_table_Champs_Dates_Users(_dsListeConfig.dtListeChamp, false);
            _oAppMeta_Config.ListeParam_Get_table_Champs(_dsListeConfig.dtListeChamp, "Bag_Meta_Champs_Tache");
        }


        protected override void Fill_DataTable_Primaire( dtListeChampDataTable dt_Champs, eDemandeRequeteSQL p_Demande_Requete )
        {
        }
    }
}
