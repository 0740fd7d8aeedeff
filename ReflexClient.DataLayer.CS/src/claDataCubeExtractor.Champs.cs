/*
 * Appends SQL fragments for a cube extraction to the string fields it, iw and iu. jf adds the
 * expression from ir's time-axis builder when its criteria name a time-axis field. jg walks the
 * field names in il and looks each up in hr.dtCubeChamp. For each field it appends a select
 * expression to it and a matching expression without alias to iw. For display tables it also
 * appends a LEFT ... ON text to iu. A row's HS_SQL texts, or else its Cube_CatStyle and
 * display-table settings, decide the fragments. A schema error is passed to f_Throw_Error and ends
 * the walk.
 */
using System;
using ReflexClient.Common;

namespace ReflexClient.DataLayer
{
  ///-------------------------------------------------------------
  /// <summary>
  /// Classe de la Couche d'Accès aux Données, pour construire la requête SQL d'extraction de Cube
  /// </summary>
  ///-------------------------------------------------------------
  public partial class claDataCubeExtractor : claDataAccess4
  {
    #region /// DATES - COMME DANS CLADATACUBEDATEFACTORY (mais la classe Factory ne sert qu'à n'avoir pas de listbox sur le forms pour les critères de dates)
    /// <summary>
    /// A blank NomChamp_AxeTemporel forces Charger_AxeTemporel to false, so the name overrides the
    /// flag; eDemandeSQL is not read.
    /// </summary>
    private void jf(eDemandeRequeteSQL eDemandeSQL)
    {
      string eDemandesIndexSQL = null;

      if (ir.Criteres.NomChamp_AxeTemporel.Trim().Length == 0)
      {
        ir.Criteres.Charger_AxeTemporel = false;
      }

      if (!ir.Criteres.Charger_AxeTemporel)
      {
        return;
      }

      eDemandesIndexSQL = ir.Construire_SQL_Select_Axe_Temporel();
      // The expression goes into it followed by WHERE 1=1, so conditions appended later can each
      // start with AND. In iw it gets a trailing comma like the other list items.
      it = it + eDemandesIndexSQL + " WHERE 1=1 ";
      iw = iw + eDemandesIndexSQL + ",";
    }

    #endregion


    #region /// CHAMPS (STRING BUILDER)
    // Entrées :
    // Cette classe va chercher les champs dans dsSchema
    // - le dataset Cube ds (meta data access dans dsCubeSchema.dtCube)
    private void jg(eDemandeRequeteSQL eDemandeSQL)
    {
      // Each name in il is looked up with FindByFieldName, and names with no row are skipped
      // silently. Every fragment added to it or iw ends with a comma, so the lists always carry a
      // trailing separator.
      dsCubeSchema.dtCubeChampRow dtChampsRow = null;
      string aliasAffichage = "";
      string cheminComplet = "";
      string nomTableAbregee = "";
      string NomChamp_Custo = "";
      string NomFRComplet = "";
      // Decides whether the display join gets a language condition: true for display tables whose
      // name starts with "tc", otherwise set by ref from hq.Get_PrimaryKeyTable.
      var bool0 = false;
      string strChampGlobal = null;

      #region DEBUT - CHARGEMENT DES CHAMPS

      foreach (string F in il)
      {
        dtChampsRow = hr.dtCubeChamp.FindByFieldName(F);
        if (dtChampsRow != null)
        {
          // JOIN dans le -DtAlias select et group by qu'on a trouvé l'SQL (donc un peu à l'aveugle), on met tout car ca va sur plussieurs ligne
          if (!string.IsNullOrEmpty(dtChampsRow.HS_SQLSelect))
          {
            // A row with HS_SQLSelect skips all style logic. Its select and group-by texts are
            // copied, with a comma added only when missing, and its join text is appended with no
            // separator check.
            it = it + " " + dtChampsRow.HS_SQLSelect.Trim();
            if (!dtChampsRow.HS_SQLSelect.TrimEnd() .EndsWith(","))
            {
              it = it + ",";
            }

            iw = iw + " " + dtChampsRow.HS_SQLGroupBy.Trim();
            if (!dtChampsRow.HS_SQLGroupBy.TrimEnd() .EndsWith(","))
            {
              iw = iw + ",";
            }

            iu = iu + " " + dtChampsRow.HS_SQLJoin.Trim();

            continue;
          }

          // DEBUT- SELECT DES COLONNES CATEGORIE / TABLE / VALEUR PIVOT

          #region DEBUT - SELECT DES COLONNES CATEGORIE / TABLE / VALEUR PIVOT

          // Construction chemin complet
          // Identifiant du Champ
          if (string.IsNullOrEmpty(dtChampsRow.JoinAlias.Trim()))
          {
            // A blank JoinAlias puts this literal text where the alias goes in every fragment
            // built for the field.
            nomTableAbregee = "Invalid DtAlias";
          }
          else
          {
            nomTableAbregee = dtChampsRow.JoinAlias;
          }

          // Without CodColumn the field name is the column, which later lets the select omit the
          // AS alias because cheminComplet equals F.
          if (string.IsNullOrEmpty(dtChampsRow.CodColumn.Trim()))
          {
            cheminComplet = F;
          }
          else
          {
            cheminComplet = dtChampsRow.CodColumn;
          }


          // Only three styles are handled; any other Cube_CatStyle value adds nothing for this
          // field.
          switch ((eCubeStyleCat) dtChampsRow.Cube_CatStyle)
          {
            // DTCube.CatStyle.RECHERCHE_PROGRESSIVE
            // 0 et + : DtAlias / Colonne - 2 conditions pour Join le <displayTable ds le schema
            // Code Identifiant Table + Colonne cod
            // + Colonne lib pour table displayTable>1 - le Select - 3 cas
            // 1/ Join sur UTP
            // 2/ Join pour tables pour Statut Client et Lien Instruments, txt libellés  + colonne cod, mais ordre txtLibellé et colonne cod inversé
            // 3/ Afficher qu'une colonne cod pas de join pour displayTable = 0

            case eCubeStyleCat.RECHERCHE_PROGRESSIVE:

              // Join sur UTP
              // NOTE ; PAS DE STATUT DANS UTP - NON PAS DE PB - TXT LIBELLE INTEGRE DESALORMAIS POUR UTP
              if (dtChampsRow.DisplayTableId == Convert.ToInt16(eSchemaTable.Unite_Tiers_Presta))
              {
                // For the Unite_Tiers_Presta display table, all fragments for the field are left
                // to ji with the alias and column path.
                ji(dtChampsRow, nomTableAbregee, cheminComplet);
              }
              else if ((string.IsNullOrEmpty(dtChampsRow.Cube_DisplayFieldName.Trim())))
              {
                // No display field name: a non-zero display table is a schema error; otherwise the
                // field becomes a plain column or its Cube_SQLSelect expression.
                if (dtChampsRow.DisplayTableId > 0)
                {
                  f_Throw_Error("Erreur dans le schéma xml de définition des pivots" + "\r" + "Le champ " + dtChampsRow.FieldName + " a un displayTable différent de 0 sans displayColumn associé !!!", "", "Erreur de conception OLAP", "");
                  // Returning here leaves jg, so the fields after the faulty one in il get no
                  // fragments either.
                  return;
                }
                else if ((!string.IsNullOrEmpty(dtChampsRow.Cube_SQLSelect.Trim())))
                {
                  // Example: Cube_SQLSelect "A.x+1" with F "Tot" adds "A.x+1 AS Tot," to it and
                  // "A.x+1," to iw; continue skips the shared column append below.
                  it = it + dtChampsRow.Cube_SQLSelect + " AS " + F + ",";
                  iw = iw + dtChampsRow.Cube_SQLSelect + ",";
                  continue;
                }
                else if (cheminComplet == F)
                {
                  // Example: JoinAlias "G", CodColumn "Code", F "Cli" gives " G.Code AS Cli,";
                  // with CodColumn empty the column is F itself and no AS is written.
                  it = it + " " + nomTableAbregee + "." + cheminComplet + ",";
                }
                else
                {
                  it = it + " " + nomTableAbregee + "." + cheminComplet + " AS " + F + ",";
                }

                iw = iw + " " + nomTableAbregee + "." + cheminComplet + ",";
              }
              else if (dtChampsRow.DisplayTableId > 255)
              {
                if (cheminComplet == F)
                {
                  it = it + " " + nomTableAbregee + "." + cheminComplet + "," + dtChampsRow.Cube_DisplaySQLSelect + ",";
                }
                else
                {
                  it = it + " " + nomTableAbregee + "." + cheminComplet + " AS " + F + "," + dtChampsRow.Cube_DisplaySQLSelect + ",";
                }

                iw = iw + " " + nomTableAbregee + "." + cheminComplet + ",";
              }
              else
              {
                // TABLES DES DEFINITION ET LISTE < 255
                // TABLES PRINCIPALES => Tiers, UTP et entités légales ALIAS A G I GROUP BY etc
                if (dtChampsRow.DisplayTableId == 0)
                {
                  // A display field name with DisplayTableId 0 has no table to join, so it is
                  // reported as a schema error.
                  f_Throw_Error("Erreur dans le schéma xml de définition des pivots" + "\r" + "Le champ " + dtChampsRow.FieldName + " a un displayTable à 0 sans NomTableLien associé !!!", "", "Erreur de conception OLAP", "");
                  return;
                }
                else
                {
                  // Ids from 1 to 255 are turned into a table name by hq.Get_NomTable, which is
                  // used in the LEFT text below.
                  NomFRComplet = hq.Get_NomTable((int) dtChampsRow.DisplayTableId);

                  // Without DisplayAlias the alias comes from the id, e.g. id 12 gives "Alias12",
                  // so fields on the same display table share that alias.
                  if (string.IsNullOrEmpty(dtChampsRow.DisplayAlias.Trim()))
                  {
                    // On ne sait pas trop à qui correspondra la lettre de l'alias, mais il ne peut y avoir de homonyme dans un même C#
                    aliasAffichage = "Alias" + dtChampsRow.DisplayTableId.ToString();
                  }
                  else
                  {
                    aliasAffichage = dtChampsRow.DisplayAlias;
                  }

                  if ((!string.IsNullOrEmpty(dtChampsRow.DisplayColumn.Trim())))
                  {
                    NomChamp_Custo = dtChampsRow.DisplayColumn;
                  }
                  else
                  {
                    NomChamp_Custo = cheminComplet;
                  }

                  // Keeps the text after the first dot and brackets it: "T.LibFr" gives "[LibFr]",
                  // and "LibFr" also gives "[LibFr]" because IndexOf returns -1.
                  strChampGlobal = "[" + NomChamp_Custo.Substring(NomChamp_Custo.IndexOf(".") + 1) + "]";

                  // SELECT
                  if ((!string.IsNullOrEmpty(dtChampsRow.Cube_SQLSelect.Trim())))
                  {
                    it = it + dtChampsRow.Cube_SQLSelect + " AS " + F + ",";
                  }
                  else if (cheminComplet == F)
                  {
                    it = it + " " + nomTableAbregee + "." + cheminComplet + ",";
                  }
                  else
                  {
                    it = it + " " + nomTableAbregee + "." + cheminComplet + " AS " + F + ",";
                  }

                  // TXT LIBELLES? :-)
                  // SELECT // BOTH
                  if (!string.IsNullOrEmpty(dtChampsRow.TextNull.Trim()))
                  {
                    // Example: TextNull "n/a" with alias Alias12 gives " ISNULL(Alias12.[LibFr],
                    // 'n/a') AS " plus Cube_DisplayFieldName and a comma.
                    it = it + " ISNULL(" + aliasAffichage + "." + strChampGlobal + ", '" + dtChampsRow.TextNull + "') AS " + dtChampsRow.Cube_DisplayFieldName + ",";
                  }
                  else
                  {
                    it = it + aliasAffichage + "." + strChampGlobal + " AS " + dtChampsRow.Cube_DisplayFieldName + ",";
                  }

                  // GROUP BY
                  // 20121219 Ok, sur ces champs, on sera pas certain que cela fonctionne à l'usage alors on ajoutera GROUP BY et /ou JOIN au cas par cas.

                  if (!string.IsNullOrEmpty(dtChampsRow.Cube_SQLSelect.Trim()))
                  {
                    // The code expression and the label column are both selected, so both are
                    // added to iw.
                    iw = iw + " " + dtChampsRow.Cube_SQLSelect + "," + aliasAffichage + "." + strChampGlobal + ",";
                  }
                  else
                  {
                    iw = iw + " " + nomTableAbregee + "." + cheminComplet + "," + aliasAffichage + "." + strChampGlobal + ",";
                  }

                  // JOINS
                  // TABLE DE DEFINITION et TABLE DE LIENS
                  // cas 1 TableDef Cat1Table=0 or TableDefInDB?
                  // cas 2 TableDef Catx1Table>0

                  string codLien = "";
                  string displayParentLien = "";

                  // Parent link: with both values, CodParent is the cube-side column and
                  // DisplayParent the display-side one; with only one, that value is used on both
                  // sides.
                  if ((!string.IsNullOrEmpty(dtChampsRow.DisplayParent.Trim())))
                  {
                    displayParentLien = dtChampsRow.DisplayParent;
                    if ((!string.IsNullOrEmpty(dtChampsRow.CodParent.Trim())))
                    {
                      codLien = dtChampsRow.CodParent;
                    }
                    else
                    {
                      codLien = displayParentLien;
                    }
                  }
                  else if ((!string.IsNullOrEmpty(dtChampsRow.CodParent.Trim())))
                  {
                    codLien = dtChampsRow.CodParent;
                    displayParentLien = dtChampsRow.CodParent;
                  }

                  // ON XXX / SET --> une seule condition ON
                  if (string.IsNullOrEmpty(codLien))
                  {
                    // Without a parent link there is one ON condition, from Cube_SQLSelect or the
                    // code column to NomChamp_Custo on the display alias.
                    if (!string.IsNullOrEmpty(dtChampsRow.Cube_SQLSelect))
                    {
                      iu = iu + " LEFT " + @NomFRComplet + " " + aliasAffichage + " ON " + dtChampsRow.Cube_SQLSelect + "=" + aliasAffichage + "." + NomChamp_Custo;
                    }
                    else
                    {
                      iu = iu + " LEFT " + @NomFRComplet + " " + aliasAffichage + " ON " + nomTableAbregee + "." + cheminComplet + "=" + aliasAffichage + "." + NomChamp_Custo;
                    }
                  }
                  else
                  {
                    // With a parent link, the parent pair comes first, joined by AND to the code
                    // pair.
                    iu = iu + " LEFT " + @NomFRComplet + " " + aliasAffichage + " ON " + nomTableAbregee + "." + codLien + "=" + aliasAffichage + "." + displayParentLien + " AND " + nomTableAbregee + "." + cheminComplet + "=" + aliasAffichage + "." + NomChamp_Custo;
                  }

                  // LIENS
                  if (NomFRComplet.StartsWith("tc"))
                  {
                    bool0 = true;
                  }
                  else
                  {
                    hq.Get_PrimaryKeyTable((int) dtChampsRow.DisplayTableId, ref bool0);
                  }

                  if (bool0)
                  {
                    // Both branches end the join text with a closing parenthesis. The language
                    // condition compares tcEnumLanguageId_fk on the cube-side alias with a quoted
                    // text built from the display alias, e.g. 'Alias12_LANGUE'.
                    iu = iu + " AND " + nomTableAbregee + ".tcEnumLanguageId_fk = '" + aliasAffichage + "_LANGUE')";
                  }
                  else
                  {
                    iu = iu + ")";
                  }

                }
              }

              break;

            case eCubeStyleCat.SQL_REQUETTE_CLOSE_PERSONALISEE:
              // Cube_SQLSelect wins. Otherwise Cube_CatDigits 0 wraps the column in NonCalculable,
              // and a count such as 3 gives "LEFT(G.F,3)", keeping that many leading characters.
              // The result goes to it with AS F and to iw without.
              string SQLCStyleCode_Perso = null;

              if ((!string.IsNullOrEmpty(dtChampsRow.Cube_SQLSelect.Trim())))
              {
                SQLCStyleCode_Perso = dtChampsRow.Cube_SQLSelect;
              }
              else if (dtChampsRow.Cube_CatDigits == 0)
              {
                SQLCStyleCode_Perso = "NonCalculable(" + nomTableAbregee + "." + F + ")";
              }
              else
              {
                SQLCStyleCode_Perso = "LEFT(" + nomTableAbregee + "." + F + "," + dtChampsRow.Cube_CatDigits.ToString() + ")";
              }

              it = it + SQLCStyleCode_Perso + " AS " + F + ",";
              iw = iw + SQLCStyleCode_Perso + ",";
              break;

            case eCubeStyleCat.CODE_LIBELLE_VRAI_FAUX:

              // BoolFieldName, TextTrue and TextFalse are checked in this order, and only the
              // first missing one is reported before jg returns.
              if (string.IsNullOrEmpty(dtChampsRow.BoolFieldName))
              {
                f_Throw_Error("Erreur dans le schéma xml de définition des pivots" + "\r" + "Le champ " + dtChampsRow.FieldName + " a un CodLibelle en format VRAI_FAUX sans la balise BoolFieldName !!!", "", "Erreur de conception OLAP", "");
                return;
              }
              else if (string.IsNullOrEmpty(dtChampsRow.TextTrue))
              {
                f_Throw_Error("Erreur dans le schéma xml de définition des pivots" + "\r" + "Le champ " + dtChampsRow.FieldName + " a un CodLibelle en format VRAI_FAUX sans la balise TextTrue !!!", "", "Erreur de conception OLAP", "");
                return;
              }
              else if (string.IsNullOrEmpty(dtChampsRow.TextFalse))
              {
                f_Throw_Error("Erreur dans le schéma xml de définition des pivots" + "\r" + "Le champ " + dtChampsRow.FieldName + " a un CodLibelle en format VRAI_FAUX sans la balise TextFalse !!!", "", "Erreur de conception OLAP", "");
                return;
              }
              else if (!string.IsNullOrEmpty(dtChampsRow.Cube_SQLSelect.Trim()))
              {
                // With Cube_SQLSelect that expression stands for the column. TextTrue and
                // TextFalse are quoted into the CASE for it, while iw gets a CASE that yields 2 or
                // 1.
                it = it + "CASE WHEN " + dtChampsRow.Cube_SQLSelect + " + '¶'" + " +" + F + "," + dtChampsRow.BoolFieldName + " = " + dtChampsRow.Cube_SQLSelect + " + '¶'" + " + '1' THEN '" + dtChampsRow.TextTrue + "' ELSE '" + dtChampsRow.TextFalse + "'" + " END,";
                iw = iw + "CASE WHEN " + dtChampsRow.Cube_SQLSelect + " + '¶'" + " + " + dtChampsRow.Cube_SQLSelect + " + '¶'" + " + '1' THEN 2 ELSE 1" + " END ,";
              }
              else
              {
                // Without Cube_SQLSelect, the bare field name and the column qualified by
                // nomTableAbregee take its place in the CASE text.
                it = it + "CASE WHEN " + F + " + '¶'" + " +" + F + "," + dtChampsRow.BoolFieldName + " = " + nomTableAbregee + "." + F + " + '¶'" + " + '1' THEN '" + dtChampsRow.TextTrue + "' ELSE '" + dtChampsRow.TextFalse + "'" + " END,";
                iw = iw + "CASE WHEN " + F + " + '¶'" + " + " + F + ",";
              }

              break;
          }
        }

        #endregion
      }

      #endregion
    }
    #endregion
  }
}
