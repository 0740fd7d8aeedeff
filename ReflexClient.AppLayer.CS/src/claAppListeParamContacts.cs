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
        _oMeta = new claAppMeta(_oBag, eSchemaTable.eTY_EMP);
        _oMetaConfig_Emp = new claAppMetaConfig(_oBag, _Id_env, eSchemaTable.eTY_EMP);
        _oMetaConfig_Com = new claAppMetaConfig(_oBag, _Id_env, eSchemaTable.eTY_COM);
        _Nom_Fichier = "LISTEPARAM_CONTACTS";
    }

    public override claXMLListeParamRoot Get_New_ListeParam()
    {
        claXMLListeParamContacts claXMLListeParamContacts = new claXMLListeParamContacts();
        Ajouter_Champ_New_ListeParam(claXMLListeParamContacts, "Nom");
        Ajouter_Champ_New_ListeParam(claXMLListeParamContacts, "Prenom");
        Ajouter_Champ_New_ListeParam(claXMLListeParamContacts, "Libelle");
        Ajouter_Champ_New_ListeParam(claXMLListeParamContacts, "Adresse");
        Ajouter_Champ_New_ListeParam(claXMLListeParamContacts, "CP");
        Ajouter_Champ_New_ListeParam(claXMLListeParamContacts, "Ville");
        Ajouter_Champ_New_ListeParam(claXMLListeParamContacts, "Ref");
        Ajouter_Champ_New_ListeParam(claXMLListeParamContacts, "Id_U");
        Ajouter_Champ_New_ListeParam(claXMLListeParamContacts, "Date_MAJ_" + eSchemaTable.eTY_EMP);
        Ajouter_Champ_New_ListeParam(claXMLListeParamContacts, "Etat");
        Ajouter_Tri_New_ListeParam(claXMLListeParamContacts, "Id_P_" + eSchemaTable.eTY_EMP, 0, p_Ascendant: true);
        Ajouter_Tri_New_ListeParam(claXMLListeParamContacts, "Id_P_" + eSchemaTable.eTY_COM, 1, p_Ascendant: true);
        return claXMLListeParamContacts;
    }

    public override dtListeGroupeDataTable Get_table_Groupes()
    {
        dtListeGroupeRow dtListeGroupeRow = null;
        int num = 0;
        dtListeGroupeDataTable dtListeGroupeDataTable = new dtListeGroupeDataTable();
        dtListeGroupeRow = dtListeGroupeDataTable.NewdtListeGroupeRow();
        dtListeGroupeRow.GroupName = "Principal";
        dtListeGroupeRow.LongName = _oLocal.GetText(Asy.IdRes, "PROPRIETES_DESCRIPTION", "Principal");
        dtListeGroupeRow.ParentName = "";
        dtListeGroupeRow.Position = 1;
        dtListeGroupeDataTable.Rows.Add(dtListeGroupeRow);
        _oMetaConfig_Emp.ListeParam_Get_table_Groupes(ref dtListeGroupeDataTable, "", "FUS_LstFrmBase_" + eSchemaTable.eTY_EMP);
        num = (int)dtListeGroupeDataTable.Compute("MAX([Position])", "");
        dtListeGroupeRow = dtListeGroupeDataTable.NewdtListeGroupeRow();
        dtListeGroupeRow.GroupName = "Divers";
        dtListeGroupeRow.LongName = _oLocal.GetText(Asy.IdRes, "DESC_CHAMPSDIVERS", "Divers");
        dtListeGroupeRow.ParentName = "";
        num++;
        dtListeGroupeRow.Position = num;
        dtListeGroupeDataTable.Rows.Add(dtListeGroupeRow);
        dtListeGroupeRow = dtListeGroupeDataTable.NewdtListeGroupeRow();
        dtListeGroupeRow.GroupName = "Securite";
        dtListeGroupeRow.LongName = _oLocal.GetText(Asy.IdRes, "TITRE_SECURITE", "Sécurité");
        dtListeGroupeRow.ParentName = "";
        num++;
        dtListeGroupeRow.Position = num;
        dtListeGroupeDataTable.Rows.Add(dtListeGroupeRow);
        _oMetaConfig_Com.ListeParam_Get_table_Groupes(ref dtListeGroupeDataTable, "", "FUS_LstContacts");
        num = (int)dtListeGroupeDataTable.Compute("MAX([Position])", "");
        dtListeGroupeRow = dtListeGroupeDataTable.NewdtListeGroupeRow();
        dtListeGroupeRow.GroupName = "ModeleEditions";
        dtListeGroupeRow.LongName = _oLocal.GetText(Asy.IdRes, "ModeleEditions", "Options");
        dtListeGroupeRow.ParentName = "";
        num++;
        dtListeGroupeRow.Position = num;
        dtListeGroupeDataTable.Rows.Add(dtListeGroupeRow);
        dtListeGroupeRow = dtListeGroupeDataTable.NewdtListeGroupeRow();
        dtListeGroupeRow.GroupName = "ModeleNotes";
        dtListeGroupeRow.LongName = _oLocal.GetText(Asy.IdRes, "DESC_CHAMPSDIVERS", "Notes");
        dtListeGroupeRow.ParentName = "";
        num++;
        dtListeGroupeRow.Position = num;
        dtListeGroupeDataTable.Rows.Add(dtListeGroupeRow);
        dtListeGroupeRow = dtListeGroupeDataTable.NewdtListeGroupeRow();
        dtListeGroupeRow.GroupName = "ModeleFichiers";
        dtListeGroupeRow.LongName = _oLocal.GetText(Asy.IdRes, "Fichiers", "Fichiers");
        dtListeGroupeRow.ParentName = "";
        num++;
        dtListeGroupeRow.Position = num;
        dtListeGroupeDataTable.Rows.Add(dtListeGroupeRow);
        return dtListeGroupeDataTable;
    }

    protected override void Completer_Table_Categories()
    {
        f_Completer_table_Champs_Dates_Users(_dsListeConfig.dtListeChamp, false);
        _oMetaConfig_Emp.ListeParam_Get_table_Champs(_dsListeConfig.dtListeChamp, "FUS_LstFrmBase_" + eSchemaTable.eTY_EMP);
        _oMetaConfig_Com.ListeParam_Get_table_Champs(_dsListeConfig.dtListeChamp, "FUS_LstContacts");
    }

    protected override void Fill_DataTable_Primaire(dtListeChampDataTable dt_Champs, eDemandeRequeteSQL p_Demande_Requete)
    {
    }
}
