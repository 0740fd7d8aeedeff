/*
 * Builds a select command over the agend table into a new adapter stored in _daSociete. Columns
 * and restriction come from the same helpers as the opportunity list. Joins are generated for the
 * 'Agend' alias from the user's company restriction. The adapter maps to table '_Table1' and takes
 * one integer select parameter, @pn_id.
 */
using CalreVo.Data;

namespace ReflexClient.DataLayer
{
    public partial class claDataOpport : claDataEntity{
        /// <summary>
        /// The text is three repeated blocks. Each block has agend.id aliased as ENT_ID, the helper
        /// columns, FROM agend and the joins, followed by the restriction when one is present.
        /// </summary>
        private void CreateSelectCommand_ListerMesOpportunites_OVE_NEW_2016(){

		string sSQL_colonne = "";
		string sSQL_jointures = "";
		string sSQL = "";
		string sRestriction = "";

		// sSQL_colonne is appended right after 'agend.id ENT_ID, ', so it has to start with a
		// column name and carry no leading comma.
		this.fa_Construire_SQL_Colonne_Mes_Opportunites(ref sSQL_colonne, ref sSQL, "");
		sSQL_colonne += "";

		// Joins are built for the alias 'Agend' and are placed directly after FROM agend in each
		// block.
		claDataMeta_VB.Construire_SQL_Liste_Jointures(1,
															   "Agend",
															   _oUserInfo.Restriction_Societe.Liste_TableAliasMeta,
															   ref sSQL_jointures);

		this.fa_Construire_SQL_Restriction_Mes_Opportunites(ref sRestriction);

		// Each call replaces _daSociete with a fresh adapter, so nothing from an earlier build
		// remains.
		_daSociete = _oDataObjectProvider.NewDataAdapter();

		_daSociete.SelectText = "SELECT DISTINCT " ;
		_daSociete.SelectText += "agend.id ENT_ID, ";
		_daSociete.SelectText += "";
		_daSociete.SelectText += "";
		_daSociete.SelectText += "";
		_daSociete.SelectText += "" + sSQL_colonne;
		_daSociete.SelectText += "";
		_daSociete.SelectText += "";
		_daSociete.SelectText += "";
		_daSociete.SelectText += "";
		_daSociete.SelectText += " FROM agend ";
		_daSociete.SelectText += sSQL_jointures;
		_daSociete.SelectText += "";
		// Here the restriction gets its own WHERE, so it must be a bare condition with no leading
		// AND. A blank or whitespace-only value means no filter at all.
		if (!string.IsNullOrWhiteSpace(sRestriction)) 
			{
			_daSociete.SelectText += " WHERE " + sRestriction;
			}
		_daSociete.SelectText += "";

		_daSociete.SelectText += "";
		_daSociete.SelectText += "agend.id ENT_ID, ";
		_daSociete.SelectText += "";
		_daSociete.SelectText += "";
		_daSociete.SelectText += "";
		_daSociete.SelectText += "" + sSQL_colonne;
		_daSociete.SelectText += "";
		_daSociete.SelectText += "";
		_daSociete.SelectText += "";
		_daSociete.SelectText += "";
		_daSociete.SelectText += "";
		_daSociete.SelectText += " FROM agend ";
		_daSociete.SelectText += sSQL_jointures;
		_daSociete.SelectText += "";
		if (!string.IsNullOrWhiteSpace(sRestriction)) 
			{
			_daSociete.SelectText += " WHERE " + sRestriction;
			}
		_daSociete.SelectText += "";

		_daSociete.SelectText += "";
		_daSociete.SelectText += "agend.id ENT_ID, ";
		_daSociete.SelectText += "";
		_daSociete.SelectText += "";
		_daSociete.SelectText += "";
		_daSociete.SelectText += "" + sSQL_colonne;
		_daSociete.SelectText += "";
		_daSociete.SelectText += "";
		_daSociete.SelectText += "";
		_daSociete.SelectText += "";
		_daSociete.SelectText += "";
		_daSociete.SelectText += " FROM agend ";
		_daSociete.SelectText += sSQL_jointures;
		_daSociete.SelectText += "";
		if (!string.IsNullOrWhiteSpace(sRestriction)) 
			{
			_daSociete.SelectText += " WHERE " + sRestriction;
			}

		// Filled rows go into a table named '_Table1' rather than one named after agend.
		_daSociete.AddTableMappings("_Table1");
		// @pn_id is registered with eDataType.Integer.
		_daSociete.AddSelectParameter("@pn_id", "t_Nentier", eDataType.Integer, false);

	}
    }
}
