using ReflexClient.Common;
using static ReflexClient.Common.dsListeConfig;

namespace ReflexClient.AppLayer;

public class claAppListeParamNotes : claAppListeParamRoot
{
    private claAppMetaConfig _oMetaConfig_Com;

    public claAppListeParamNotes(claBag p_oBag, ClaAppLayer p_oBaseCliente)
        : base(p_oBag, p_oBaseCliente)
    {
        _oMetaConfig_Com = new claAppMetaConfig(_oBag, _Id_env, eSchemaTable.eTY_COM);
        _Nom_Fichier = "LISTPARAM_NOTES";
    }

    public override void Initialiser()
    {
        base.Initialiser();
    }

    public override claXMLListeParamRoot Get_New_ListeParam()
    {
        claXMLListeParamNotes claXMLListeParamNotes = new claXMLListeParamNotes();
        Ajouter_Champ_New_ListeParam(claXMLListeParamNotes, "Libelle");
        Ajouter_Champ_New_ListeParam(claXMLListeParamNotes, "Commentaire");
        Ajouter_Champ_New_ListeParam(claXMLListeParamNotes, "Code_Pays");
        Ajouter_Champ_New_ListeParam(claXMLListeParamNotes, "Code_Langue");
        Ajouter_Champ_New_ListeParam(claXMLListeParamNotes, "Id_P");
        Ajouter_Champ_New_ListeParam(claXMLListeParamNotes, "Id_E");
        Ajouter_Champ_New_ListeParam(claXMLListeParamNotes, "Id_Doc");
        Ajouter_Champ_New_ListeParam(claXMLListeParamNotes, "Type");
        Ajouter_Champ_New_ListeParam(claXMLListeParamNotes, "Id_L");
        Ajouter_Champ_New_ListeParam(claXMLListeParamNotes, "Document");
        Ajouter_Tri_New_ListeParam(claXMLListeParamNotes, "Commentaire", 0, p_Ascendant: false);
        Ajouter_Tri_New_ListeParam(claXMLListeParamNotes, "Libelle", 1, p_Ascendant: true);
        return claXMLListeParamNotes;
    }

    public override dtListeGroupeDataTable Get_table_Groupes()
    {
        dtListeGroupeDataTable dtListeGroupeDataTable = new dtListeGroupeDataTable();
        dtListeGroupeRow dtListeGroupeRow = null;
        dtListeGroupeRow = dtListeGroupeDataTable.NewdtListeGroupeRow();
        dtListeGroupeRow.GroupName = "Principal";
        dtListeGroupeRow.LongName = _oLocal.GetText(Asy.IdRes, "PROPRIETES_GENERAL", "Principal");
        dtListeGroupeRow.ParentName = "";
        dtListeGroupeRow.Position = 1;
        dtListeGroupeDataTable.Rows.Add(dtListeGroupeRow);
        return dtListeGroupeDataTable;
    }

    protected override void Completer_Table_Categories()
    {
        f_Completer_table_Champs_Dates_Users(_dsListeConfig.dtListeChamp, p_feminin: true);
    }

    protected override void Fill_DataTable_Primaire(dtListeChampDataTable dt_Champs, eDemandeRequeteSQL p_Demande_Requete)
    {
    }
}
