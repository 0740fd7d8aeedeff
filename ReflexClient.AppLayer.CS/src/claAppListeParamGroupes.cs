/*
 * Configures list parameters for groups, with the smallest setup of these classes. A new list
 * parameter comes from the base helper for checked fields, typed as claXMLListeParamGroupes. There
 * is a single top-level "Principal" group at position 1. The only fields added are the standard
 * date and user fields.
 */
using ReflexClient.Common;
using static ReflexClient.Common.dsListeConfig;

namespace ReflexClient.AppLayer;

public class claAppListeParamGroupes : claAppListeParamRoot
{
    public claAppListeParamGroupes(claBag p_oBag, ClaAppLayer p_oBaseCliente)
        : base(p_oBag, p_oBaseCliente)
    {
        _Nom_Fichier = "LISTEPARAM_GROUPES";
    }

    public override claXMLListeParamRoot Get_New_ListeParam()
    {
        return New_ListeParam_Champs_Coches<claXMLListeParamGroupes>();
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
        // The date and user fields go into the shared dtListeChamp table of _dsListeConfig, with
        // p_feminin set to false. The notes configuration passes true instead.
        f_Completer_table_Champs_Dates_Users(_dsListeConfig.dtListeChamp, p_feminin: false);
    }

    protected override void Fill_DataTable_Primaire(dtListeChampDataTable dt_Champs, eDemandeRequeteSQL p_Demande_Requete)
    {
    }
}
