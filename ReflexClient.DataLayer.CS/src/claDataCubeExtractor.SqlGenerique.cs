/*
 * Fills in the SQL select and group-by text of the cube's field rows for the generic extraction
 * case and builds up iz alongside. After debutGenerique runs, each known field name found in il
 * gets its row from hr.dtCubeChamp, and that row's HS_SQLSelect and HS_SQLGroupBy are set while
 * matching fragments are appended to iz. A name found only in im adds fragments to iz without
 * changing any row. A final loop over iq handles each name together with its base name, the same
 * name without "_filtrant".
 */
using System;
using ReflexClient.Common;

namespace ReflexClient.DataLayer
{
    /// <summary>Permet de créer un cube par extraction des données de la base de données
    /// </summary>
    public partial class claDataCubeExtractor : claDataAccess4
    {
        void sqlGenerique()
        {
            dsCubeSchema.dtCubeChampRow champ = null;
            dsCubeSchema.dtCubeChampRow champ1 = null;
            dsCubeSchema.dtCubeChampRow champtmp = null;

            string sqlChamp = "";
            string fLibAliasFiltrant = "";
            string champBase = "";
            string fLibAlias = "";
            string aliasBase = "";
            string aliasFiltrant = "";
            string sqlSomme = "";

            // iz is emptied after debutGenerique, so every fragment below is appended to an empty
            // string whatever that call did.
            debutGenerique();
            iz = "";

            if (il.Contains("partition"))
            {
                champ = hr.dtCubeChamp.FindByFieldName("partition");
                // If il contains "partition" but no row is found, iz gets nothing here, and the im
                // branch is not tried either.
                if (champ != null)
                {
                    champ.HS_SQLSelect = "Choix" + ih + "<chaine_01>";
                    champ.HS_SQLGroupBy = "<chaine_02>";
                    iz += "<chaine_03>";
                }

            }
            else if (im.Contains("partition"))
            {
                iz += "<chaine_03>";
            }

            if (il.Contains("cat1lib"))
            {
                champ = hr.dtCubeChamp.FindByFieldName("cat1lib");
                if (champ != null)
                {
                    champ.HS_SQLSelect = "texte1" + ih + "<chaine_04>";
                    champ.HS_SQLGroupBy = "texte1";
                    iz += ", texte1";
                }
            }

            if (il.Contains("cat1lib") || im.Contains("cat1lib"))
            {
                // The guard keeps this fragment out when iz already holds "texte2".
                if (!iz.Contains("texte2"))
                {
                    iz += "<chaine_03>";
                }
            }
            if (il.Contains("cat3lib"))
            {
                champ = hr.dtCubeChamp.FindByFieldName("cat3lib");
                if (champ != null)
                {
                    // Both properties are assigned twice: this quoted literal is the prefix, and
                    // sqlSomme, built from ih and ik, is appended to it below.
                    champ.HS_SQLSelect = "'<TABLENAME>'";
                    champ.HS_SQLGroupBy = "'<TABLENAME>'";

                    sqlSomme = "texte3" + ih + "<chaine_05>" + ik + "<chaine_06>";
                    champ.HS_SQLSelect = champ.HS_SQLSelect + sqlSomme + " As cat3lib";
                    champ.HS_SQLGroupBy = champ.HS_SQLGroupBy + sqlSomme + "<chaine_07>";

                    iz += ", texte3";
                    string nomTable = "<chaine_08>";
                    iz += "<chaine_09>";
                    // nomTable is placed after the fixed prefix by string.Format.
                    iz += string.Format("<chaine_10>{0}", nomTable);
                }
            }
            if (il.Contains("cat2lib"))
            {
                champ = hr.dtCubeChamp.FindByFieldName("cat2lib");
                if (champ != null)
                {
                    champ.HS_SQLSelect = "texte2" + ig + "<chaine_11>";
                    champ.HS_SQLGroupBy = "texte2";
                    iz += ", texte2";
                    iz += "<chaine_12>";
                    iz += "<chaine_13>";
                }
            }
            if (il.Contains("<chaine_14>"))
            {
                sqlChampsComplementaires();
            }
            // Unlike the other blocks, this one checks ListeCat rather than il.
            if (ListeCat.Contains("<chaine_15>"))
            {
                champ = hr.dtCubeChamp.FindByFieldName("<chaine_15>");
                if (champ != null)
                {
                    champ.HS_SQLSelect = "<chaine_16>";
                    champ.HS_SQLGroupBy = "<chaine_16>";
                    // The result of hy.ContainsCategorie decides whether the select and group-by
                    // end with sqlSomme and an alias, or with fixed suffixes.
                    if (hy.ContainsCategorie("<chaine_17>"))
                    {
                        sqlSomme = "<chaine_18>";
                        champ.HS_SQLSelect = champ.HS_SQLSelect + sqlSomme + "<chaine_19>";
                        champ.HS_SQLGroupBy = champ.HS_SQLGroupBy + sqlSomme + "<chaine_07>";
                    }
                    else
                    {
                        champ.HS_SQLSelect += "<chaine_20>";
                        champ.HS_SQLGroupBy += "<chaine_21>";
                    }
                    iz += "<chaine_22>";
                }
            }

            // Each entry is paired with its base name. For example, "abcdnom_filtrant" gives
            // champBase "abcdnom", fLibAliasFiltrant "fsum__nom_filtrant" and fLibAlias
            // "fsum__nom". An entry without "_filtrant" is its own base, and Substring(4) throws
            // on names shorter than four characters.
            foreach (string c in iq)
            {
                champBase = c.Replace("_filtrant", "");
                // Entries found only in im pass this test, but no row or iz text changes for them,
                // because every update below also requires il.
                if (il.Contains(c) || im.Contains(c) || il.Contains(champBase) || im.Contains(champBase))
                {
                    fLibAliasFiltrant = "fsum__" + c.Substring(4);
                    fLibAlias = "fsum__" + champBase.Substring(4);
                    champtmp = hr.dtCubeChamp.FindByFieldName(c);
                    if (champtmp != null)
                    {
                        champ1 = hr.dtCubeChamp.FindByFieldName(champBase);
                        // Both rows must exist, or neither field is updated in this pass.
                        if (champ1 != null)
                        {
                            aliasFiltrant = champtmp.DisplayAlias;
                            aliasBase = champ1.DisplayAlias;
                            // The base and the filtering field are handled separately, each only
                            // if il contains its own name. Both can run in the same pass, with
                            // sqlChamp rebuilt before the second.
                            if (il.Contains(champBase))
                            {
                                sqlChamp = "<chaine_23>" + champBase;
                                champ1.HS_SQLSelect = sqlChamp + "<chaine_24>" + aliasBase + "<chaine_25>" + ih + "<chaine_26>" + fLibAlias + "<chaine_07>";
                                champ1.HS_SQLGroupBy = sqlChamp + "<chaine_07>" + aliasBase + "<chaine_27>";
                                iz = iz + "<chaine_28>" + aliasBase + "<chaine_29>" + sqlChamp + "<chaine_30>" + aliasBase + "<chaine_31>";
                            }
                            if (il.Contains(c))
                            {
                                sqlChamp = "<chaine_23>" + c;
                                champtmp.HS_SQLSelect = sqlChamp + "<chaine_24>" + aliasFiltrant + "<chaine_32>" + ih + "<chaine_26>" + fLibAliasFiltrant + "<chaine_07>";
                                champtmp.HS_SQLGroupBy = sqlChamp + "<chaine_07>" + aliasFiltrant + "<chaine_33>";
                                // The filtering field's iz fragment uses a different opening piece
                                // than the base field's, but it repeats the alias and sqlChamp in
                                // the same way.
                                iz = iz + "<chaine_34>" + aliasFiltrant + "<chaine_29>" + sqlChamp + "<chaine_30>" + aliasFiltrant + "<chaine_35>";
                            }
                        }
                    }
                }
            }
        }

    }

}
