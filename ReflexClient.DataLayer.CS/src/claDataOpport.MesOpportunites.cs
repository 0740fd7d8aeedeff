/*
 * Builds the select command that lists a third party's opportunities. Helper methods supply the
 * column list, the joins allowed by the user's company restriction and an extra restriction. The
 * code then writes three '#4-' sections of SQL into a new adapter's SelectText. Each section
 * repeats the same SELECT DISTINCT columns and joins, and the restriction is added to each section
 * when it is not blank. The adapter is stored in _oDataAdapter, mapped to com_Opportunite, and
 * takes @COM_TIERS_ID as its only select parameter, typed String.
 */
using System;
using System.Runtime.InteropServices;

using CalreVo.Data;

using ReflexClient.Common;

namespace ReflexClient.DataLayer
{
   public partial class claDataOpport: claDataEntity
   {
      /// <summary>
      /// Replaced by a new adapter each time fv_Set_CommandText runs, so any earlier SelectText,
      /// mappings or parameters are dropped with the old instance.
      /// </summary>
      private claDataAdapter _oDataAdapter;

      private void fv_Set_CommandText()
      {
         string v_SQL, v_SQL_Jointures, v_SQL_Restriction;

         string l_SQL_Colonnes = "";

         v_SQL_Jointures = "";
         v_SQL = "";
         v_SQL_Restriction = "";

         // The helper writes the select columns into l_SQL_Colonnes by reference. The list must be
         // complete here, because two more columns are appended right after with a leading comma.
         fa_Construire_SQL_Colonne_Mes_Opportunites(
ref            l_SQL_Colonnes
,ref            v_SQL
,               "");

         // Every row gets a constant Z_CODE of 1 and the organisation id. The con_Organisation
         // reference only resolves if the joins built below bring that alias into the query, since
         // FROM names only com_Opportunite.
         l_SQL_Colonnes += ", 1 AS Z_CODE, con_Organisation.ORGANISATION_ID1 ";

         claDataMeta_VB.Construire_SQL_Liste_Jointures(1, "", _oUserInfo.Restriction_Societe.Liste_TableAliasMeta, ref v_SQL_Jointures);

         fa_Construire_SQL_Restriction_Mes_Opportunites(ref v_SQL_Restriction);

         // The adapter must exist before the SelectText steps below, which all append to its
         // property.
         _oDataAdapter = _oDataObjectProvider.NewDataAdapter();

         // First part
         _oDataAdapter.SelectText = "#4- ";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "SELECT DISTINCT " + l_SQL_Colonnes;
         _oDataAdapter.SelectText += " FROM com_Opportunite ";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += v_SQL_Jointures;
         // Ties the first section to one third party. Its value comes through the @COM_TIERS_ID
         // select parameter registered at the end.
         _oDataAdapter.SelectText += "\r\nWHERE com_Opportunite.COM_TIERS_ID = @COM_TIERS_ID\r\n";

         // A blank or whitespace-only restriction adds nothing. Otherwise it is placed after a
         // space right behind the WHERE filter, so it must start with its own connector, such as
         // AND, to form valid SQL.
         if (!string.IsNullOrWhiteSpace(v_SQL_Restriction))
         {
            _oDataAdapter.SelectText += " " + v_SQL_Restriction;
         }

         // Closes the section opened by '#4- ' above, so the markers delimit it inside the single
         // SelectText string.
         _oDataAdapter.SelectText += "#4-Fin\r\n";

         // Second part
         _oDataAdapter.SelectText += "#4- ";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "SELECT DISTINCT " + l_SQL_Colonnes;
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += v_SQL_Jointures;
         _oDataAdapter.SelectText += "";

         if (!string.IsNullOrWhiteSpace(v_SQL_Restriction))
         {
            _oDataAdapter.SelectText += " " + v_SQL_Restriction;
         }

         _oDataAdapter.SelectText += "#4-Fin\r\n";

         // Third part
         _oDataAdapter.SelectText += "#4- ";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "SELECT DISTINCT " + l_SQL_Colonnes;
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += "";
         _oDataAdapter.SelectText += v_SQL_Jointures;
         _oDataAdapter.SelectText += "";

         if (!string.IsNullOrWhiteSpace(v_SQL_Restriction))
         {
            _oDataAdapter.SelectText += " " + v_SQL_Restriction;
         }

         // Filled rows land in a table named com_Opportunite in the dataset.
         _oDataAdapter.AddTableMappings("com_Opportunite");

         _oDataAdapter.AddSelectParameter("@COM_TIERS_ID", "", eDataType.String, false);
      }
   }
}
