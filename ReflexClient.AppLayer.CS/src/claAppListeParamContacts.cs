/*
 * Builds list parameters for contacts by combining two schema tables, eTY_EMP and eTY_COM, each
 * read through its own claAppMetaConfig. The default list shows a fixed set of columns, sorted
 * first by the EMP parent id and then by the COM parent id. The group table and the field table
 * are filled in the same order: local groups or date/user fields first, then EMP metadata keyed by
 * "FUS_LstFrmBase_" plus the EMP value, then COM metadata keyed by "FUS_LstContacts". Hand-built
 * groups are numbered after whatever positions the metadata has already added.
 */
using ReflexClient.Common;
using static ReflexClient.Common.dsListeConfig;

namespace ReflexClient.AppLayer;

public class claAppListeParamContacts : claAppListeParamRoot
{
    private claAppMeta _oMeta;

    private claAppMetaConfig _oMetaConfig_Emp;

    private claAppMetaConfig _oMetaConfig_Com;

    public claAppListeParamContacts(claBag p_oBag, ClaAppLayer p_oBaseCliente) : base(p_oBag, p_oBaseCliente)
    {
        // Both metadata configurations are built from the same bag and _Id_env, one per schema
        // table. The group and field builders below use these shared instances.
        _oMeta = new claAppMeta(_oBag, eSchemaTable.eTY_EMP);
        _oMetaConfig_Emp = new claAppMetaConfig(_oBag, _Id_env, eSchemaTable.eTY_EMP);
        _oMetaConfig_Com = new claAppMetaConfig(_oBag, _Id_env, eSchemaTable.eTY_COM);
        _Nom_Fichier = "LISTEPARAM_CONTACTS";
    }

    public override claXMLListeParamRoot Get_New_ListeParam()
    {
        claXMLListeParamContacts oListeParam = new claXMLListeParamContacts();
        // Each call adds one column to the new list parameter, in the order the calls are made
        // here. "Date_MAJ_" is followed by the EMP enum value, so that column name depends on the
        // table.
        Ajouter_Champ_New_ListeParam(oListeParam, "Nom");
        Ajouter_Champ_New_ListeParam(oListeParam, "Prenom");
        Ajouter_Champ_New_ListeParam(oListeParam, "Libelle");
        Ajouter_Champ_New_ListeParam(oListeParam, "Adresse");
        Ajouter_Champ_New_ListeParam(oListeParam, "CP");
        Ajouter_Champ_New_ListeParam(oListeParam, "Ville");
        Ajouter_Champ_New_ListeParam(oListeParam, "Ref");
        Ajouter_Champ_New_ListeParam(oListeParam, "Id_U");
        Ajouter_Champ_New_ListeParam(oListeParam, "Date_MAJ_" + eSchemaTable.eTY_EMP);
        Ajouter_Champ_New_ListeParam(oListeParam, "Etat");
        // The third argument is the sort priority. With priority 0, the EMP parent id is the
        // primary ascending key, and the COM parent id at priority 1 breaks ties.
        Ajouter_Tri_New_ListeParam(oListeParam, "Id_P_" + eSchemaTable.eTY_EMP, 0, p_Ascendant: true);
        Ajouter_Tri_New_ListeParam(oListeParam, "Id_P_" + eSchemaTable.eTY_COM, 1, p_Ascendant: true);
        return oListeParam;
    }

    public override dtListeGroupeDataTable Get_table_Groupes()
    {
        dtListeGroupeRow drGroupe = null;
        int iPosition = 0;
        dtListeGroupeDataTable dtGroupes = new dtListeGroupeDataTable();
        drGroupe = dtGroupes.NewdtListeGroupeRow();
        drGroupe.GroupName = "Principal";
        drGroupe.LongName = _oLocal.GetText(Asy.IdRes, "PROPRIETES_DESCRIPTION", "Principal");
        drGroupe.ParentName = "";
        drGroupe.Position = 1;
        dtGroupes.Rows.Add(drGroupe);
        // The EMP metadata appends its own groups to dtGroupes at positions this method cannot
        // know in advance. The next line reads the highest Position back so that "Divers" and
        // "Securite" follow them. For example, if the metadata ends at position 4, Divers gets 5
        // and Securite gets 6. The MAX is never empty here because "Principal" is already in the
        // table.
        _oMetaConfig_Emp.ListeParam_Get_table_Groupes(ref dtGroupes, "", "FUS_LstFrmBase_" + eSchemaTable.eTY_EMP);
        iPosition = (int)dtGroupes.Compute("MAX([Position])", "");
        drGroupe = dtGroupes.NewdtListeGroupeRow();
        drGroupe.GroupName = "Divers";
        drGroupe.LongName = _oLocal.GetText(Asy.IdRes, "DESC_CHAMPSDIVERS", "Divers");
        drGroupe.ParentName = "";
        iPosition++;
        drGroupe.Position = iPosition;
        dtGroupes.Rows.Add(drGroupe);
        drGroupe = dtGroupes.NewdtListeGroupeRow();
        drGroupe.GroupName = "Securite";
        drGroupe.LongName = _oLocal.GetText(Asy.IdRes, "TITRE_SECURITE", "Sécurité");
        drGroupe.ParentName = "";
        iPosition++;
        drGroupe.Position = iPosition;
        dtGroupes.Rows.Add(drGroupe);
        _oMetaConfig_Com.ListeParam_Get_table_Groupes(ref dtGroupes, "", "FUS_LstContacts");
        // The highest Position is read again after the COM metadata has added its groups. The
        // three model groups are then numbered one after another beyond it. For example, if COM
        // ends at 9, they get 10, 11 and 12.
        iPosition = (int)dtGroupes.Compute("MAX([Position])", "");
        drGroupe = dtGroupes.NewdtListeGroupeRow();
        drGroupe.GroupName = "ModeleEditions";
        drGroupe.LongName = _oLocal.GetText(Asy.IdRes, "ModeleEditions", "Options");
        drGroupe.ParentName = "";
        iPosition++;
        drGroupe.Position = iPosition;
        dtGroupes.Rows.Add(drGroupe);
        drGroupe = dtGroupes.NewdtListeGroupeRow();
        drGroupe.GroupName = "ModeleNotes";
        drGroupe.LongName = _oLocal.GetText(Asy.IdRes, "DESC_CHAMPSDIVERS", "Notes");
        drGroupe.ParentName = "";
        iPosition++;
        drGroupe.Position = iPosition;
        dtGroupes.Rows.Add(drGroupe);
        drGroupe = dtGroupes.NewdtListeGroupeRow();
        drGroupe.GroupName = "ModeleFichiers";
        drGroupe.LongName = _oLocal.GetText(Asy.IdRes, "Fichiers", "Fichiers");
        drGroupe.ParentName = "";
        iPosition++;
        drGroupe.Position = iPosition;
        dtGroupes.Rows.Add(drGroupe);
        return dtGroupes;
    }

    protected override void Completer_Table_Categories()
    {
        // Date and user fields are added first, then the EMP fields and then the COM fields. The
        // EMP and COM calls use the same keys as the group builder, so each field lands in a group
        // created by the same configuration.
        f_Completer_table_Champs_Dates_Users(_dsListeConfig.dtListeChamp, false);
        _oMetaConfig_Emp.ListeParam_Get_table_Champs(_dsListeConfig.dtListeChamp, "FUS_LstFrmBase_" + eSchemaTable.eTY_EMP);
        _oMetaConfig_Com.ListeParam_Get_table_Champs(_dsListeConfig.dtListeChamp, "FUS_LstContacts");
    }

    protected override void Fill_DataTable_Primaire(dtListeChampDataTable dt_Champs, eDemandeRequeteSQL p_Demande_Requete)
    {
    }
}
