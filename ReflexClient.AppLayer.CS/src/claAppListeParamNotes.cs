/*
 * Configures list parameters for notes. A new list parameter lists ten fixed columns and sorts
 * them by two keys. The group table holds a single top-level "Principal" group. The field table
 * gets only the standard date and user fields. A COM-table metadata configuration is created in
 * the constructor from the bag and _Id_env, but none of the overrides shown here use it.
 */
using ReflexClient.Common;
using static ReflexClient.Common.dsListeConfig;

namespace ReflexClient.AppLayer;

public class claAppListeParamNotes : claAppListeParamRoot
{
    private claAppMetaConfig _oMetaConfig_Com;

    public claAppListeParamNotes(claBag p_oBag, ClaAppLayer p_oBaseCliente)
        : base(p_oBag, p_oBaseCliente)
    {
        // Built once per instance for the eTY_COM schema table.
        _oMetaConfig_Com = new claAppMetaConfig(_oBag, _Id_env, eSchemaTable.eTY_COM);
        _Nom_Fichier = "LISTPARAM_NOTES";
    }

    public override void Initialiser()
    {
        base.Initialiser();
    }

    public override claXMLListeParamRoot Get_New_ListeParam()
    {
        claXMLListeParamNotes oListeParam = new claXMLListeParamNotes();
        // Columns are added in this order. The ids Id_P, Id_E, Id_Doc and Id_L are listed without
        // a table suffix, unlike the contacts configuration.
        Ajouter_Champ_New_ListeParam(oListeParam, "Libelle");
        Ajouter_Champ_New_ListeParam(oListeParam, "Commentaire");
        Ajouter_Champ_New_ListeParam(oListeParam, "Code_Pays");
        Ajouter_Champ_New_ListeParam(oListeParam, "Code_Langue");
        Ajouter_Champ_New_ListeParam(oListeParam, "Id_P");
        Ajouter_Champ_New_ListeParam(oListeParam, "Id_E");
        Ajouter_Champ_New_ListeParam(oListeParam, "Id_Doc");
        Ajouter_Champ_New_ListeParam(oListeParam, "Type");
        Ajouter_Champ_New_ListeParam(oListeParam, "Id_L");
        Ajouter_Champ_New_ListeParam(oListeParam, "Document");
        // Commentaire is the primary key and sorts descending (priority 0). Libelle sorts
        // ascending only among rows with the same Commentaire.
        Ajouter_Tri_New_ListeParam(oListeParam, "Commentaire", 0, p_Ascendant: false);
        Ajouter_Tri_New_ListeParam(oListeParam, "Libelle", 1, p_Ascendant: true);
        return oListeParam;
    }

    public override dtListeGroupeDataTable Get_table_Groupes()
    {
        dtListeGroupeDataTable dtGroupes = new dtListeGroupeDataTable();
        dtListeGroupeRow drGroupe = null;
        drGroupe = dtGroupes.NewdtListeGroupeRow();
        drGroupe.GroupName = "Principal";
        drGroupe.LongName = _oLocal.GetText(Asy.IdRes, "PROPRIETES_GENERAL", "Principal");
        drGroupe.ParentName = "";
        drGroupe.Position = 1;
        dtGroupes.Rows.Add(drGroupe);
        return dtGroupes;
    }

    protected override void Completer_Table_Categories()
    {
        // Passes p_feminin as true, the opposite of the contacts and groups configurations.
        f_Completer_table_Champs_Dates_Users(_dsListeConfig.dtListeChamp, p_feminin: true);
    }

    protected override void Fill_DataTable_Primaire(dtListeChampDataTable dt_Champs, eDemandeRequeteSQL p_Demande_Requete)
    {
    }
}
