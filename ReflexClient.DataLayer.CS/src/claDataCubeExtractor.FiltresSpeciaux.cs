/*
 * Builds SQL text for the special cube fields and collects the extra table names their joins need.
 * AjouterFiltresSpeciaux first resets the filters and empties claCubeTable. It then checks, in a
 * fixed order, which fields appear in ListeBase, ListeArrondi, ListeCat or ListeChampsArrondi:
 * nonconformity type and group, the two dates, unit, category, then each rounded field with its
 * label. Each field found in CubeSchema gets its HS_SQLSelect and HS_SQLGroupBy strings set. Table
 * fragments are appended to the shared claCubeTable string as comma-prefixed pieces.
 */
using ReflexClient.Common;
using ReflexCommon;

using System;
using System.Data.Common;
using System.Data.OleDb;

namespace ReflexClient.DataLayer
{
  /// <summary>
  /// Surcharge de clsDataAccess pour préparer les requêtes d'extraction de données en vue de la construction des cubes multidimensionnels
  /// </summary>
  public partial class claDataCubeExtractor : claDataAccess4
  {

    /// <summary>
    /// Ajoute les filtres spéciaux sur différents champs afin d'y référencer les clauses JOIN
    /// </summary>
    private void AjouterFiltresSpeciaux()
    {
      // Filtres spéciaux
      dsCubeSchema.dtCubeChampRow champ = null;
      dsCubeSchema.dtCubeChampRow champLibelle = null;
      dsCubeSchema.dtCubeChampRow champArrondi = null;
      // Loop work variables; they are overwritten on each pass through ListeChampsArrondi, so
      // values from an earlier name never carry into the next.
      string colonneCode = "";
      string tableArrondi = "";
      string nomLibelle = "";
      string tableLibelle = "";
      string nomStd = "";
      string aliasLibelle = "";
      string aliasArrondi = "";
      string aliasStd = "";
      string requete = "";

      // claCubeTable is emptied after the reset, and every later append starts with a comma, so
      // the finished string always begins with ",".
      ReinitialiserFiltres();
      claCubeTable = "";

      //' Type de nonconformité
      if (ListeBase.Contains(ajListeChampsObligatoires.eoTypeNC))
      {

        // FindByFieldName can return null when the schema lacks the field; every branch checks for
        // null and then skips the field without touching claCubeTable.
        champ = CubeSchema.dtCubeChamp.FindByFieldName(ajListeChampsObligatoires.eoTypeNC);
        if (champ != null)
        {
          // The LEFT JOINs keep every dtTypeNC row even when no group or detection row matches.
          // The label is built as type label, then group label and trimmed detection text in
          // parentheses.
          champ.HS_SQLSelect = "SELECT " + AliasTableCube + ".CodType as FieldValue, dtTypeNC.LibTypeNC + ' ('+ toGroup.LibGroupe+ ' - '+trim(ConcatDetect)+')' as FieldLibelle FROM dtTypeNC LEFT JOIN toGroup ON dtTypeNC.CodGroupe=toGroup.CodGroupe LEFT JOIN toDetectParType ON dtTypeNC.CodType=toDetectParType.CodType";
          champ.HS_SQLGroupBy = "dtTypeNC.CodType";
          claCubeTable += ",dtTypeNC";

          // Groupe
          if (ListeBase.Contains(ajListeChampsObligatoires.eoGroupe))
          {
            // Group is handled here only when the type is also in ListeBase; the else-if below
            // covers group requests without the type.
            champ = CubeSchema.dtCubeChamp.FindByFieldName(ajListeChampsObligatoires.eoGroupe);
            if (champ != null)
            {
              champ.HS_SQLSelect = "SELECT toGroup.CodGroupe as FieldValue, toGroup.LibGroupe as FieldLibelle FROM dtTypeNC INNER JOIN toGroup ON dtTypeNC.CodGroupe=toGroup.CodGroupe";
              champ.HS_SQLGroupBy = "SELECT toGroup.CodGroupe as FieldValue, toGroup.LibGroupe as FieldLibelle FROM dtTypeNC INNER JOIN toGroup ON dtTypeNC.CodGroupe=toGroup.CodGroupe";
            }
          }
        }

      }

      else if (ListeBase.Contains(ajListeChampsObligatoires.eoGroupe) || ListeArrondi.Contains(ajListeChampsObligatoires.eoGroupe) || ListeArrondi.Contains(ajListeChampsObligatoires.eoTypeNC))
      {

        // Groupe
        champ = CubeSchema.dtCubeChamp.FindByFieldName(ajListeChampsObligatoires.eoGroupe);
        // This branch is reached when the type is not in ListeBase but the group is requested, or
        // the type appears only in ListeArrondi. Either way only the group field row is filled.
        if (champ != null)
        {
          champ.HS_SQLSelect = "SELECT toGroup.CodGroupe as FieldValue, toGroup.LibGroupe as FieldLibelle FROM dtTypeNC INNER JOIN toGroup ON dtTypeNC.CodGroupe=toGroup.CodGroupe";
          champ.HS_SQLGroupBy = "SELECT toGroup.CodGroupe as FieldValue, toGroup.LibGroupe as FieldLibelle FROM dtTypeNC INNER JOIN toGroup ON dtTypeNC.CodGroupe=toGroup.CodGroupe";

          // dtTypeNC is appended only when the group row exists; in the first branch it is
          // appended with the type field instead.
          claCubeTable += ",dtTypeNC";
        }


      }




      // Date (NC ou enregistrement)
      if (ListeBase.Contains(ajListeChampsObligatoires.d_NC) || ListeBase.Contains(ajListeChampsObligatoires.d_SaisieNC))
      {

        if (ListeBase.Contains(ajListeChampsObligatoires.d_NC))
        {
          champ = CubeSchema.dtCubeChamp.FindByFieldName(ajListeChampsObligatoires.d_NC);
          if (champ != null)
          {
            // requete first holds the shared SELECT prefix, then is reused for the join suffix.
            // The result is "SELECT DateChargt AS _timestamp FROM dtNC,(select …) dtActionCorrect
            // WHERE …".
            requete = "SELECT DateChargt AS _timestamp FROM ";
            champ.HS_SQLSelect = requete + "dtNC";
            champ.HS_SQLGroupBy = requete + "dtNC";
            // The subquery groups dtActionCorrect by NUSTRATE and takes min values, giving one row
            // per NUSTRATE. It is joined to AliasTableNC on NUSTRATE, followed by
            // ConditionJointureNC.
            requete = ",(select min(nustrate) as nustrate, min([" + ajListeChampsObligatoires.CodPosteNC + "]) as [" + ajListeChampsObligatoires.CodPosteNC + "] FROM dtActionCorrect group by NUSTRATE) dtActionCorrect WHERE " + AliasTableNC + ".NUSTRATE*=dtActionCorrect.NUSTRATE AND " + ConditionJointureNC + " ";
            champ.HS_SQLSelect = champ.HS_SQLSelect + requete + " ";
            champ.HS_SQLGroupBy = champ.HS_SQLGroupBy + requete + " ";
          }
        }

        // Date d'enregistrement
        if (ListeBase.Contains(ajListeChampsObligatoires.d_SaisieNC))
        {
          champ = CubeSchema.dtCubeChamp.FindByFieldName(ajListeChampsObligatoires.d_SaisieNC);
          if (champ != null)
          {
            champ.HS_SQLSelect = "SELECT " + AliasTableNC + ".DatOpening AS _timestamp FROM dtNC";
            champ.HS_SQLGroupBy = "SELECT DatOpening AS _timestamp FROM dtNC";
          }
        }

        // Appended once for the whole date block, whether one or both date fields were requested.
        claCubeTable += ",dtNC,dtNCQte";
      }

      else if (ListeArrondi.Contains(ajListeChampsObligatoires.d_SaisieNC))
      {
        // A registration date present only in ListeArrondi sets no SQL on the field but still
        // needs these three tables.
        claCubeTable += ",dtNC,dtNCCateg,dtNCQte";
      }

      // Unité - Statut (corporatif ou non)
      if (ListeBase.Contains(ajListeChampsObligatoires.CodPosteNC))
      {
        // Unit filtering is delegated, and only when the unit column is in ListeBase.
        AjouterFiltreUnite();
      }


      // Catégorie de NC
      if (ListeCat.Contains("Cat1"))
      {
        // Only the "Cat1" entry of ListeCat is handled here.
        champ = CubeSchema.dtCubeChamp.FindByFieldName("Cat1");
        if (champ != null)
        {
          champ.HS_SQLSelect = "SELECT CODETAPE AS FieldValue, LIBETAPE AS FieldLibelle FROM toCategNC1 ";
          champ.HS_SQLGroupBy = "SELECT CODETAPE AS FieldValue, LIBETAPE AS FieldLibelle FROM toCategNC1 ";
          claCubeTable += ",dtNCCateg";
        }
      }




      //' Extraction des filtres arrondi supplémentaires
      foreach (string nomArrondi in ListeChampsArrondi)
      {
        // Derives the paired names, for example "Arrondi_X" becomes "ArrondiLibelle1_X". A name
        // without the d_NC text leaves nomStd equal to nomArrondi.
        nomLibelle = nomArrondi.Replace("Arrondi_", "ArrondiLibelle1_");
        nomStd = nomArrondi.Replace(ajListeChampsObligatoires.d_NC, ajListeChampsObligatoires.d_NC + "Std");
        // Work is done if either the rounded name or its label name appears in either list.
        if (ListeBase.Contains(nomArrondi) || ListeArrondi.Contains(nomArrondi) || ListeBase.Contains(nomLibelle) || ListeArrondi.Contains(nomLibelle))
        {

          // Table names are "dt" plus the name from its fifth character on. A name shorter than
          // four characters makes Substring throw.
          tableArrondi = "dt" + nomArrondi.Substring(4);
          tableLibelle = "dt" + nomLibelle.Substring(4);
          champArrondi = CubeSchema.dtCubeChamp.FindByFieldName(nomArrondi);
          if (champArrondi != null)
          {
            // Both the rounded row and the label row must exist; otherwise this name adds nothing.
            champLibelle = CubeSchema.dtCubeChamp.FindByFieldName(nomLibelle);
            if (champLibelle != null)
            {
              aliasArrondi = champArrondi.DisplayAlias;
              aliasLibelle = champLibelle.DisplayAlias;
              // Both fragments begin with a comma so they can be spliced directly into
              // claCubeTable.
              aliasStd = "," + nomStd + " AS ";
              colonneCode = "," + champLibelle.CodColumn;
              // Three cases follow: rounded field requested; only the label in ListeBase; only the
              // label in ListeArrondi.
              if (ListeBase.Contains(nomArrondi) || ListeArrondi.Contains(nomArrondi))
              {
                champArrondi.HS_SQLSelect = "SELECT " + aliasArrondi + ".CODETAPE AS FieldValue, LIBETAPE AS FieldLibelle FROM dtNC WHERE " + AliasTableCube + ".NUSTRATE=" + tableArrondi + ".NUSTRATE";
                champArrondi.HS_SQLGroupBy = aliasArrondi + ".CODETAPE, ";
                if (ListeBase.Contains(nomLibelle))
                {
                  champLibelle.HS_SQLSelect = "SELECT " + aliasLibelle + ".CODETAPE AS FieldValue, " + nomArrondi + ", " + aliasLibelle + ".LIBETAPE AS " + nomLibelle + ", " + aliasLibelle + ".LIBETAPE AS FieldLibelle FROM dtNC WHERE " + AliasTableCube + ".NUSTRATE=" + tableLibelle + ".NUSTRATE";
                  champLibelle.HS_SQLGroupBy = aliasLibelle + ".CODETAPE, " + aliasLibelle + ".LIBETAPE, " + aliasLibelle + ".CODETAPE";
                }
                else
                {
                  // Without a base label, the label's code selection is appended to the rounded
                  // field's own SQL rather than stored on the label row.
                  champArrondi.HS_SQLSelect = champArrondi.HS_SQLSelect + "SELECT " + aliasLibelle + ".CODETAPE AS FieldValue, " + nomArrondi + ".NUSTRATE";
                  champArrondi.HS_SQLGroupBy = champArrondi.HS_SQLGroupBy + aliasLibelle + ".CODETAPE, ";
                }
                // Table fragments for both the label alias and the rounded alias are appended in
                // this case.
                claCubeTable = claCubeTable + "," + aliasLibelle + ",dtNC,dtNCCateg" + aliasStd + colonneCode + "=dtNCCateg." + aliasLibelle + "." + colonneCode + "=dtNCCateg." + aliasLibelle + "," + aliasArrondi + ",dtNC,dtNCCateg" + aliasLibelle + "=" + aliasArrondi + ".NUSTRATE";
              }
              else if (ListeBase.Contains(nomLibelle))
              {
                champLibelle.HS_SQLSelect = "SELECT " + aliasLibelle + ".LIBETAPE AS " + nomLibelle + ", " + aliasLibelle + ".LIBETAPE AS FieldLibelle FROM dtNC WHERE " + AliasTableCube + ".NUSTRATE=" + tableLibelle + ".NUSTRATE";
                champLibelle.HS_SQLGroupBy = aliasLibelle + ".LIBETAPE, " + aliasLibelle + ".CODETAPE";
                claCubeTable = claCubeTable + "," + aliasLibelle + ",dtNC,dtNCCateg" + aliasStd + colonneCode + "=dtNCCateg." + aliasLibelle + "." + colonneCode + "=dtNCCateg." + aliasLibelle + "=dtNC.NUSTRATE";
              }
              else
              {
                // Reached when only the label appears in ListeArrondi. The tables are still added,
                // but no SQL is set on either row.
                claCubeTable = claCubeTable + "," + aliasLibelle + ",dtNC,dtNCCateg" + aliasStd + colonneCode + "=dtNCCateg." + aliasLibelle + "." + colonneCode + "=dtNCCateg." + aliasLibelle + "=dtNC.NUSTRATE";
              }
            }
          }
        }
      }
    }
  }

}
