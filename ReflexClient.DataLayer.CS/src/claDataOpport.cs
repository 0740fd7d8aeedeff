using CalreVo.Data;

namespace ReflexClient.DataLayer
{
    public partial class claDataOpport : claDataEntity{
        private void CreateSelectCommand_ListerMesOpportunites_OVE_NEW_2016(){

		string sSQL_colonne = "";
		string sSQL_jointures = "";
		string sSQL = "";
		string sRestriction = "";

		this.fa_Construire_SQL_Colonne_Mes_Opportunites(ref sSQL_colonne, ref sSQL, "");
		sSQL_colonne += "";

		claDataMeta_VB.Construire_SQL_Liste_Jointures(1,
															   "Agend",
															   _oUserInfo.Restriction_Societe.Liste_TableAliasMeta,
															   ref sSQL_jointures);

		this.fa_Construire_SQL_Restriction_Mes_Opportunites(ref sRestriction);

		dk = _oDataObjectProvider.NewDataAdapter();

		dk.SelectText = "SELECT DISTINCT " ;
		dk.SelectText += "agend.id ENT_ID, ";
		dk.SelectText += "";
		dk.SelectText += "";
		dk.SelectText += "";
		dk.SelectText += "" + sSQL_colonne;
		dk.SelectText += "";
		dk.SelectText += "";
		dk.SelectText += "";
		dk.SelectText += "";
		dk.SelectText += " FROM agend ";
		dk.SelectText += sSQL_jointures;
		dk.SelectText += "";
		if (!string.IsNullOrWhiteSpace(sRestriction)) 
			{
			dk.SelectText += " WHERE " + sRestriction;
			}
		dk.SelectText += "";

		dk.SelectText += "";
		dk.SelectText += "agend.id ENT_ID, ";
		dk.SelectText += "";
		dk.SelectText += "";
		dk.SelectText += "";
		dk.SelectText += "" + sSQL_colonne;
		dk.SelectText += "";
		dk.SelectText += "";
		dk.SelectText += "";
		dk.SelectText += "";
		dk.SelectText += "";
		dk.SelectText += " FROM agend ";
		dk.SelectText += sSQL_jointures;
		dk.SelectText += "";
		if (!string.IsNullOrWhiteSpace(sRestriction)) 
			{
			dk.SelectText += " WHERE " + sRestriction;
			}
		dk.SelectText += "";

		dk.SelectText += "";
		dk.SelectText += "agend.id ENT_ID, ";
		dk.SelectText += "";
		dk.SelectText += "";
		dk.SelectText += "";
		dk.SelectText += "" + sSQL_colonne;
		dk.SelectText += "";
		dk.SelectText += "";
		dk.SelectText += "";
		dk.SelectText += "";
		dk.SelectText += "";
		dk.SelectText += " FROM agend ";
		dk.SelectText += sSQL_jointures;
		dk.SelectText += "";
		if (!string.IsNullOrWhiteSpace(sRestriction)) 
			{
			dk.SelectText += " WHERE " + sRestriction;
			}

		dk.AddTableMappings("_Table1");
		dk.AddSelectParameter("@pn_id", "t_Nentier", eDataType.Integer, false);

	}
    }
}
