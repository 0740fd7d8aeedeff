/*
 * Configures the field-restriction list parameters. A new list parameter comes from the base
 * helper for checked fields. The group table holds two fixed top-level groups: access permissions
 * at position 1 and organisation at position 2. The category and primary-data hooks have empty
 * bodies, so this class adds no fields of its own.
 */
using ReflexClient.Common;
using static ReflexClient.Common.dsListeConfig;

namespace ReflexClient.AppLayer;

public class claAppChampsRestrictionEtablis : claAppListeParamRoot
{
    private claAppMetaConfig _oMetaConfig1;

    private claAppMetaConfig _oMetaConfig2;

    public claAppChampsRestrictionEtablis(claBag p_oBag, ClaAppLayer p_oBaseCliente)
        : base(p_oBag, p_oBaseCliente)
    {
        _Nom_Fichier = "CHAMPS_RESTRICTION";
    }

    public override void Initialiser()
    {
        base.Initialiser();
    }

    public override claXMLListeParamRoot Get_New_ListeParam()
    {
        // The generic argument is the root list-parameter type itself, so no specialised
        // list-parameter class is created here.
        return New_ListeParam_Champs_Coches<claXMLListeParamRoot>();
    }

    public override dtListeGroupeDataTable Get_table_Groupes()
    {
        dtListeGroupeDataTable dtGroupes = new dtListeGroupeDataTable();
        dtListeGroupeRow drGroupe = null;
        drGroupe = dtGroupes.NewdtListeGroupeRow();
        // Both groups have an empty ParentName, which makes them top-level, and Position sets
        // their order as 1 then 2.
        drGroupe.GroupName = "DroitsPermis";
        drGroupe.LongName = _oLocal.GetText(Asy.IdRes, "CENTRALES", "Permissions d'accès");
        drGroupe.ParentName = "";
        drGroupe.Position = 1;
        dtGroupes.Rows.Add(drGroupe);
        drGroupe = dtGroupes.NewdtListeGroupeRow();
        drGroupe.GroupName = "Organisation";
        drGroupe.LongName = _oLocal.GetText(Asy.IdRes, "TITRE_PLNG_RES", "Organisation");
        drGroupe.ParentName = "";
        drGroupe.Position = 2;
        dtGroupes.Rows.Add(drGroupe);
        return dtGroupes;
    }

    protected override void Completer_Table_Categories()
    {
    }

    protected override void Fill_DataTable_Primaire(dtListeChampDataTable dt_Champs, eDemandeRequeteSQL p_Demande_Requete)
    {
    }
}
