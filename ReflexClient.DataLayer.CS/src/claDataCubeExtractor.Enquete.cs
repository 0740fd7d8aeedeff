/*
 * Rewrites the SQL text of selected cube fields before a cube extraction and builds up extra SQL
 * text in iz. After calling js and resetting iz, the method tests whether each known field name
 * appears in il (and for some fields im), finds the matching row in hr.dtCubeChamp with
 * FindByFieldName, and overwrites that row's HS_SQLSelect, HS_SQLGroupBy and sometimes HS_SQLJoin.
 * Rows that are not found are skipped. The edited hr.dtCubeChamp and iz then go to
 * claDataMeta_VB.Construire_SQL_Extraction_Cube twice, first for the JOINED schema as "Enquete"
 * and then for AUDIT as "Audit", so every edit has to be made before those calls.
 */
using System;

using ReflexClient.Common;

namespace ReflexClient.DataLayer
{
    public partial class claDataCubeExtractor : claDataAccess4
    {
        private void jd()
        {
            dsCubeSchema.dtCubeChampRow champ = null;
            dsCubeSchema.dtCubeChampRow champD2 = null;
            dsCubeSchema.dtCubeChampRow champD1 = null;
            string libelleD2 = "";
            string tableD1 = "";
            string nomD2 = "";
            string tableD2 = "";
            string aliasD2 = "";
            string aliasD1 = "";
            string totalAll = "";
            string sqlVille = "";
            js();
            // iz is reset after js runs, so anything js leaves in iz is discarded and each later
            // step only appends to this starting value.
            this.iz = "\r\n ";
            if (this.il.Contains("IdVille"))
            {
                champ = hr.dtCubeChamp.FindByFieldName("IdVille");
                if (champ != null)
                {
                    sqlVille = "IdVille AS IdVilleInconnu_TAB";
                    // The select lists three outputs, but the group-by uses only the first alias,
                    // so the two Max columns are aggregates within each IdVille group.
                    champ.HS_SQLSelect = sqlVille + ", Max(VilleDepart) AS IdVilleConnu_TAB, Max(IdVille) AS IdVille_TAB";
                    champ.HS_SQLGroupBy = sqlVille + "";
                    // The subqueries read #tmpJBV followed by ik. They are appended to both the
                    // select and the group-by, so both stay in step.
                    sqlVille = ", (SELECT Min(IdVille) FROM #tmpJBV" + this.ik + ") AS IdVilleInconnu_TABV, (SELECT Max(VilleDepart) FROM #tmpJBV WHERE IdVille=IdVilleInconnu_TABV) AS IdVilleConnu_TAB, (SELECT Max(IdVille) FROM #tmpJBV WHERE IdVilleDepart=IdVilleInconnu_TABV) AS IdVille_TAB";
                    champ.HS_SQLSelect = champ.HS_SQLSelect + sqlVille + ", Max(IdComSaisie) AS IdComSaisie_TAB";
                    champ.HS_SQLGroupBy = champ.HS_SQLGroupBy + sqlVille + "";
                    // The separator is added only when the IdVille row exists, so iz grows only
                    // for fields that were actually rewritten.
                    this.iz += ",\r\n";
                }
            }
            if (this.il.Contains("IdCarreau_30X30"))
            {
                champ = hr.dtCubeChamp.FindByFieldName("IdCarreau_30X30");
                if (champ != null)
                {
                    champ.HS_SQLSelect = "IdCarreau AS IdCarreau_30X30";
                    champ.HS_SQLGroupBy = "IdCarreau AS IdCarreau_30X30";
                    // Clearing HS_SQLJoin means this field is taken straight from IdCarreau with
                    // no join.
                    champ.HS_SQLJoin = "";
                }
            }
            if (this.il.Contains("ModuloIdEnqDep_2500"))
            {
                champ = hr.dtCubeChamp.FindByFieldName("ModuloIdEnqDep_2500");
                if (champ != null)
                {
                    // The value is shifted by 100000 and then reduced modulo ij. For example, with
                    // IdEnqDep 102600 and ij 2500, the result is (102600-100000) % 2500 = 100.
                    champ.HS_SQLSelect = "(CAST((IdEnqDep-100000) AS BigInt) % " + this.ij + ") AS ModuloIdEnqDep_2500";
                    champ.HS_SQLGroupBy = "ModuloIdEnqDep_2500";
                    champ.HS_SQLJoin = "";
                }
            }
            if (this.il.Contains("IdCarreau_100X100"))
            {
                champ = hr.dtCubeChamp.FindByFieldName("IdCarreau_100X100");
                if (champ != null)
                {
                    // SQL substring is 1-based, so it keeps four characters starting at the second
                    // one. For example, IdCarreau 1234567 gives '2345', and appending '00' gives
                    // '234500'.
                    champ.HS_SQLSelect = "substring( cast(IdCarreau AS VarChar(10)),2, 4 ) + '00' AS IdCarreau_100X100";
                    champ.HS_SQLGroupBy = "IdCarreau_100X100";
                    champ.HS_SQLJoin = "";
                }
            }
            if (this.il.Contains("BirthDateMois"))
            {
                champ = hr.dtCubeChamp.FindByFieldName("BirthDateMois");
                if (champ != null)
                {
                    // Adding minus the day number plus one moves the date back to day 1 of its
                    // month. For example, a BirthDate on day 15 moves back 14 days.
                    champ.HS_SQLSelect = "DATEADD(dd, DATEPART(dd,BirthDate)*-1+1," + this.ih + ".BirthDate) AS BirthDateMois";
                    champ.HS_SQLGroupBy = "BirthDateMois";
                    this.iz = this.iz + ",\r\n";
                    // When both month fields are requested, BirthDateMoisAnnee reuses the
                    // BirthDateMois alias, and the separator is added only once, in the outer
                    // branch.
                    if (this.il.Contains("BirthDateMoisAnnee"))
                    {
                        champ = hr.dtCubeChamp.FindByFieldName("BirthDateMoisAnnee");
                        if (champ != null)
                        {
                            champ.HS_SQLSelect = "BirthDateMois";
                            champ.HS_SQLGroupBy = "BirthDateMois";
                        }
                    }
                }
            }
            else if (this.il.Contains("BirthDateMoisAnnee"))
            {
                champ = hr.dtCubeChamp.FindByFieldName("BirthDateMoisAnnee");
                if (champ != null)
                {
                    champ.HS_SQLSelect = "BirthDateMois";
                    champ.HS_SQLGroupBy = "BirthDateMois";
                    this.iz = this.iz + ",\r\n";
                }
            }
            else if (this.im.Contains("BirthDateMoisAnnee") || this.im.Contains("BirthDateMois"))
            {
                this.iz = this.iz + ",\r\n";
            }
            foreach (string nomD1 in this.iq)
            {
                // Replace changes every "_D1" in the name. A name with no "_D1" gives a nomD2
                // equal to nomD1.
                nomD2 = nomD1.Replace("_D1", "_D2");
                if (this.il.Contains(nomD1) || this.im.Contains(nomD1) || this.il.Contains(nomD2) || this.im.Contains(nomD2))
                {
                    // Substring(4) drops the first four characters to form the temp table name. A
                    // name shorter than four characters makes Substring throw.
                    tableD1 = "#tmp" + nomD1.Substring(4);
                    tableD2 = "#tmp" + nomD2.Substring(4);
                    champD1 = hr.dtCubeChamp.FindByFieldName(nomD1);
                    // Both the D1 and D2 rows must exist. If either one is missing, nothing is
                    // written for this pair, not even to iz.
                    if (champD1 != null)
                    {
                        champD2 = hr.dtCubeChamp.FindByFieldName(nomD2);
                        if (champD2 != null)
                        {
                            aliasD1 = champD1.DisplayAlias;
                            aliasD2 = champD2.DisplayAlias;
                            totalAll = ", TotalAll";
                            // The D2 label comes from Cube_SQLSelect when it is set, and otherwise
                            // falls back to the Libelle column of the D2 join alias.
                            if (!string.IsNullOrEmpty(champD2.Cube_SQLSelect))
                            {
                                libelleD2 = champD2.Cube_SQLSelect;
                            }
                            else
                            {
                                libelleD2 = champD2.JoinAlias + ".Libelle";
                            }
                            if (this.il.Contains(nomD1) || this.im.Contains(nomD1))
                            {
                                // These assignments replace any earlier HS_SQLSelect and
                                // HS_SQLGroupBy on the D1 row. The else branch below relies on
                                // this fresh text when it appends to it.
                                champD1.HS_SQLSelect = "SELECT " + aliasD1 + ", Count(*) AS NbEnquetesTot FROM " + this.ih + " WHERE idcom<0 " + tableD1 + "";
                                champD1.HS_SQLGroupBy = aliasD1 + ", Count(*) DESC";
                                if (this.il.Contains(nomD2))
                                {
                                    champD2.HS_SQLSelect = "SELECT " + aliasD2 + ", " + nomD1 + ", " + aliasD2 + ", " + nomD2 + ", " + aliasD2 + ", Count(*) AS NbEnquetesTot FROM " + this.ih + " WHERE idcom<0 " + tableD2 + "";
                                    champD2.HS_SQLGroupBy = aliasD2 + ", " + aliasD2 + ", Count(*) DESC," + aliasD2 + ", Count(*) DESC";
                                }
                                else
                                {
                                    // champCumul refers to the same row as champD1, so the append
                                    // extends the select text that was just assigned to champD1.
                                    dsCubeSchema.dtCubeChampRow champCumul = champD1;
                                    champCumul.HS_SQLSelect = champCumul.HS_SQLSelect + "SELECT " + aliasD2 + ", " + nomD1 + "";
                                    champD1.HS_SQLGroupBy = champD1.HS_SQLGroupBy + aliasD2 + ", ";
                                }
                                // This case covers a D1 field requested in il or im. The text
                                // appended to iz depends on whether D1 is requested, whether only
                                // D2 is in il, or whether neither holds.
                                this.iz = this.iz + ", " + aliasD2 + " INTEGER NOT NULL ," + totalAll + libelleD2 + ", ALTER TABLE #tmp" + aliasD2 + " ALTER COLUMN " + aliasD1 + " INTEGER NOT NULL ," + aliasD2 + " AS ( cast(" + aliasD1 + ") PERSISTED, Cube_Idx CHAR(1))";
                            }
                            else if (this.il.Contains(nomD2))
                            {
                                champD2.HS_SQLSelect = "SELECT " + aliasD2 + ", " + nomD2 + ", " + aliasD2 + ", Count(*) AS NbEnquetesTot FROM " + this.ih + " WHERE idcom<0 " + tableD2 + "";
                                champD2.HS_SQLGroupBy = aliasD2 + ", Count(*) DESC," + aliasD2 + ", Count(*) DESC";
                                this.iz = this.iz + ", " + aliasD2 + " INTEGER NOT NULL ," + totalAll + libelleD2 + ", ALTER TABLE #tmp" + aliasD2 + " ,";
                            }
                            else
                            {
                                // This case is reached when only im mentions nomD2. The D2 row's
                                // SQL stays unchanged, and only iz is extended.
                                this.iz = this.iz + ", " + aliasD2 + " INTEGER NOT NULL ," + totalAll + libelleD2 + ", ALTER TABLE #tmp" + aliasD2 + " ,";
                            }
                        }
                    }
                }
            }
            // The loop runs exactly once, with i = 1. In every Format call, {0} becomes 1 and {1}
            // becomes ii.
            for (int i = 1; i <= 1; i++)
            {
                if (this.il.Contains("IDModalite" + i.ToString()) || this.il.Contains("Note" + i.ToString()))
                {
                    champ = hr.dtCubeChamp.FindByFieldName("IDModalite" + i.ToString());
                    if (champ != null)
                    {
                        // The select concatenates 'VALEUR' strings around IDModalite and Libelle.
                        // The group-by repeats that same expression so that the grouped and
                        // selected labels match.
                        champ.HS_SQLSelect = string.Format("SELECT IDModalite{0} AS IDModalite{0}, IDFiltre AS IDFiltre_P{0}, MissingModalite AS MissingModalite_P{0}, 'VALEUR' + IDModalite{0}+ '-'+ 'VALEUR' + Libelle AS Libelle, Min(Cast(Default_Idx AS Int)) AS 'Default_Idx' FROM {1}Filter", i, this.ii);
                        champ.HS_SQLGroupBy = string.Format("IDModalite{0}, IDFiltre_P{0}, MissingModalite_P{0}, 'VALEUR' + IDModalite{0} + '-'+ 'VALEUR' + Libelle, IDFiltre_P{0}, MissingModalite_P{0} ", i);
                    }
                    // The index statements are appended even when the IDModalite row was not
                    // found, because they sit outside the null check.
                    this.iz += string.Format("\r\nCREATE Index #tmpIDModalite{0} ON #tmpIDModalite{0}(IDModalite{0})", i);
                    this.iz += string.Format("\r\nCREATE Index #tmpIDModalite{0}_Lib ON #tmpIDModalite{0}(Libelle)", i);
                    // Note1 needs IDModalite1's index statements too, because the enclosing test
                    // accepts either name.
                    if (this.il.Contains("Note" + i.ToString()))
                    {
                        champ = hr.dtCubeChamp.FindByFieldName("Note" + i.ToString());
                        if (champ != null)
                        {
                            champ.HS_SQLSelect = string.Format("SELECT DISTINCT 'VALEUR' + IDModalite{0}+ '-'+ 'VALEUR' + Libelle AS Note{0} FROM {1}Filter WHERE IDModalite{0} IS NOT NULL", i, this.ii);
                            champ.HS_SQLGroupBy = string.Format("'VALEUR' + IDModalite{0} + '-'+ 'VALEUR' + Libelle", i);
                        }
                        this.iz += string.Format("\r\nCREATE Index #tmpNote{0} ON #tmpNote{0}(Note{0})", i);
                    }
                }
                else
                {
                    // When these fields appear only in im, only the IDModalite index is added, and
                    // no field SQL is rewritten.
                    if (this.im.Contains("IDModalite" + i.ToString()) || this.im.Contains("Note" + i.ToString()))
                    {
                        this.iz += string.Format("\r\nCREATE Index #tmpIDModalite{0} ON #tmpIDModalite{0}(IDModalite{0})", i);
                    }
                }
            }
            // iz is passed by ref, so the second call receives iz exactly as the first call leaves
            // it. Both calls read the rows as edited above.
            claDataMeta_VB.Construire_SQL_Extraction_Cube(hr.dtCubeChamp, ref iz, Convert.ToInt32(eSchemaTable.JOINED), "Enquete", il);
            claDataMeta_VB.Construire_SQL_Extraction_Cube(hr.dtCubeChamp, ref iz, Convert.ToInt32(eSchemaTable.AUDIT), "Audit", il);
        }
    }
}
