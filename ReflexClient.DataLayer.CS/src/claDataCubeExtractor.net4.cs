/*
 * Fills in the per-field SQL text of the cube schema rows. BuildCubeFieldSql checks which field
 * names appear in the mercore, mercore1 and mercore2 collections. It finds the matching rows of
 * mds.dtCubeChamp by field name and writes their HS_SQLSelect and HS_SQLGroupBy text, and
 * sometimes HS_SQLJoin, using the mtable, mlinkField, mlinkTable and mpivotTable fields. At the
 * same time it rebuilds mdebugSql from an empty string, and a field whose name is not in the
 * collections or has no row is not touched here.
 */
using System;
using System.Linq;
using System.Windows;
using VSData;
using ReflexClient.Common;
using System.Resources;
using System.Windows.Interop;
using ReflexClient.ContractLayer;

namespace ReflexClient.DataLayer
{
  public partial class claDataCubeExtractor : claDataAccess4
  {
    /// <summary>
    /// Calls JoinTable first, then handles a fixed set of fields, then paired field and alias
    /// names, then one pivot column, in that order; mrow is reused for each lookup, so each block
    /// assigns it before reading it.
    /// </summary>
    private void BuildCubeFieldSql()
    {
      dsCubeSchema.dtCubeChampRow mrow = null;
      dsCubeSchema.dtCubeChampRow mrowAlias = null;
      dsCubeSchema.dtCubeChampRow mrowField = null;
      string tsqlField = "";
      string tfieldKey = "";
      string tsqlAlias = "";
      string taliasKey = "";
      string taliasDisplay = "";
      string tfieldDisplay = "";
      string tjoinSql = "";
      JoinTable();
      // The reset comes after JoinTable, so mdebugSql holds only what the steps below add.
      mdebugSql = "";
      if (mercore.Contains(c.ng("",63263)))
      {
        mrow = mds.dtCubeChamp.FindByFieldName(c.ng("",63263));
        if (mrow != null)
        {
          // Select and group-by start from the same text, then both get the same join expression
          // built from mtable and mlinkField, each with a different ending.
          mrow.HS_SQLSelect = c.ng("",63163);
          mrow.HS_SQLGroupBy = c.ng("",63163);
          tjoinSql = c.ng("",60657) + mtable + c.ng("",59460) + mlinkField + c.ng("",61411);
          mrow.HS_SQLSelect = mrow.HS_SQLSelect + tjoinSql + c.ng("",59536);
          mrow.HS_SQLGroupBy = mrow.HS_SQLGroupBy + tjoinSql + c.ng("",61058);
          // This debug text is added only when the row exists.
          mdebugSql += c.ng("",60813);
          string tdebugValue = c.ng("",60511);
          mdebugSql += c.ng("",62873);
          mdebugSql += string.Format(c.ng("",57962), tdebugValue);
        }
      }
      if (mercore.Contains(c.ng("",63302)))
      {
        mrow = mds.dtCubeChamp.FindByFieldName(c.ng("",63302));
        if (mrow != null)
        {
          mrow.HS_SQLSelect = c.ng("",61650);
          mrow.HS_SQLGroupBy = c.ng("",61650);
          mrow.HS_SQLJoin = c.ng("",61509);
        }
      }
      if (mercore.Contains(c.ng("",58059)))
      {
        mrow = mds.dtCubeChamp.FindByFieldName(c.ng("",58059));
        if (mrow != null)
        {
          mrow.HS_SQLSelect = c.ng("",58166) + mlinkTable + c.ng("",62229);
          mrow.HS_SQLGroupBy = c.ng("",62167);
          mrow.HS_SQLJoin = c.ng("",63431);
        }
      }
      if (mercore.Contains(c.ng("",60296)))
      {
        mrow = mds.dtCubeChamp.FindByFieldName(c.ng("",60296));
        if (mrow != null)
        {
          mrow.HS_SQLSelect = c.ng("",63311);
          mrow.HS_SQLGroupBy = c.ng("",62674);
          mrow.HS_SQLJoin = c.ng("",57480);
        }
      }
      if (mercore.Contains(c.ng("",63164)))
      {
        mrow = mds.dtCubeChamp.FindByFieldName(c.ng("",63164));
        if (mrow != null)
        {
          // This field and the next also add debug text, but they set no HS_SQLJoin.
          mrow.HS_SQLSelect = c.ng("",63365) + mtable + c.ng("",61028);
          mrow.HS_SQLGroupBy = c.ng("",59898);
          mdebugSql += c.ng("",62178);
        }
      }
      if (mercore.Contains(c.ng("",58291)))
      {
        mrow = mds.dtCubeChamp.FindByFieldName(c.ng("",58291));
        if (mrow != null)
        {
          mrow.HS_SQLSelect = c.ng("",62106) + mtable + c.ng("",60156);
          mrow.HS_SQLGroupBy = c.ng("",63710);
          mdebugSql += c.ng("",57885);
        }
      }
      // Each name in mercore2 is paired with an alias made by one string replacement; the pair is
      // handled when either name is in mercore or mercore1, but SQL is written only for the names
      // that are in mercore.
      foreach (string tfieldName in mercore2)
      {
        tsqlAlias = tfieldName.Replace(c.ng("",63420), c.ng("",58061));
        if (mercore.Contains(tfieldName) || mercore1.Contains(tfieldName) || mercore.Contains(tsqlAlias) || mercore1.Contains(tsqlAlias))
        {
          // Substring(4) drops the first four characters, so a name shorter than four throws
          // ArgumentOutOfRangeException; each key is the same prefix plus the rest of its name.
          tfieldKey = c.ng("",58390) + tfieldName.Substring(4);
          taliasKey = c.ng("",58390) + tsqlAlias.Substring(4);
          mrowField = mds.dtCubeChamp.FindByFieldName(tfieldName);
          if (mrowField != null)
          {
            // Both the field row and the alias row must exist; if either is missing, neither gets
            // SQL, even when only one of them is in mercore.
            mrowAlias = mds.dtCubeChamp.FindByFieldName(tsqlAlias);
            if (mrowAlias != null)
            {
              tfieldDisplay = mrowField.DisplayAlias;
              taliasDisplay = mrowAlias.DisplayAlias;
              // The alias is handled before the field, so its debug text comes first, and
              // tsqlField is then overwritten with the field's own value.
              if (mercore.Contains(tsqlAlias))
              {
                tsqlField = c.ng("",60606) + tsqlAlias;
                mrowAlias.HS_SQLSelect = tsqlField + c.ng("",58423) + taliasDisplay + c.ng("",61360) + mtable + c.ng("",62435) + taliasKey + c.ng("",61058);
                mrowAlias.HS_SQLGroupBy = tsqlField + c.ng("",61058) + taliasDisplay + c.ng("",63719);
                mdebugSql = mdebugSql + c.ng("",58873) + taliasDisplay + c.ng("",62146) + tsqlField + c.ng("",60257) + taliasDisplay + c.ng("",63652);
              }
              if (mercore.Contains(tfieldName))
              {
                tsqlField = c.ng("",60606) + tfieldName;
                mrowField.HS_SQLSelect = tsqlField + c.ng("",58423) + tfieldDisplay + c.ng("",62678) + mtable + c.ng("",62435) + tfieldKey + c.ng("",61058);
                mrowField.HS_SQLGroupBy = tsqlField + c.ng("",61058) + tfieldDisplay + c.ng("",58744);
                mdebugSql = mdebugSql + c.ng("",57958) + tfieldDisplay + c.ng("",62146) + tsqlField + c.ng("",60257) + tfieldDisplay + c.ng("",61095);
              }
            }
          }
        }
      }
      // The bounds make this loop run once, with mnPCol equal to 1; that number is appended to the
      // field names and passed to the format strings.
      for (int mnPCol = 1; mnPCol <= 1; mnPCol++)
      {
        if (mercore.Contains(c.ng("",58455) + mnPCol.ToString()) || mercore.Contains(c.ng("",58460) + mnPCol.ToString()))
        {
          mrow = mds.dtCubeChamp.FindByFieldName(c.ng("",58455) + mnPCol.ToString());
          if (mrow != null)
          {
            mrow.HS_SQLSelect = string.Format(c.ng("",57892), mnPCol, mpivotTable);
            mrow.HS_SQLGroupBy = string.Format(c.ng("",59860), mnPCol);
          }
          // These debug lines are added whether or not the row was found.
          mdebugSql += string.Format(c.ng("",60256), mnPCol);
          mdebugSql += string.Format(c.ng("",59489), mnPCol);
          if (mercore.Contains(c.ng("",58460) + mnPCol.ToString()))
          {
            mrow = mds.dtCubeChamp.FindByFieldName(c.ng("",58460) + mnPCol.ToString());
            if (mrow != null)
            {
              mrow.HS_SQLSelect = string.Format(c.ng("",62527), mnPCol, mpivotTable);
              mrow.HS_SQLGroupBy = string.Format(c.ng("",58869), mnPCol);
            }
            // This line is likewise added even when the second row is missing.
            mdebugSql += string.Format(c.ng("",60458), mnPCol);
          }
        }
        else if (mercore1.Contains(c.ng("",58455) + mnPCol.ToString()) || mercore1.Contains(c.ng("",58460) + mnPCol.ToString()))
        {
          // A column found only in mercore1 gets debug text but no SQL on any row.
          mdebugSql += string.Format(c.ng("",60256), mnPCol);
        }
      }
    }
  }
}
