/*
 * Builds a claDataCubeExtractor over an invoicing cube schema and an unconnected server base, then
 * checks the SQL it writes for extraction, counting, advanced filters and date keywords. Schema
 * and Champ fill the typed rows, and Extracteur adds the categories, the measures and a start year
 * for the time axis. Each test reads LastRequest or the returned text. Fill_Cube throws when it
 * reaches the server, so those tests wrap it in ThrowsAny and check the request afterwards.
 */
using System;
using System.Collections.Generic;
using System.Data;
using ReflexClient.Common;
using ReflexClient.DataLayer;
using Xunit;

namespace ReflexClient.Tests.DataLayer
{
    [Collection("Base sans serveur")]
    public class CubeExtractorTests
    {
        // A server base whose connection is built from its settings; no server answers on localhost.
        internal static claDataBaseServeur BaseSansServeur()
        {
            var oBase = new claDataBaseServeur
            {
                Srv_Host = "localhost",
                Srv_DataBaseName = "ReflexServeur",
                Srv_Login = "reflex",
                Srv_Password = "reflex",
                Srv_Connection_TimeOut = 2
            };
            Assert.False(oBase.Initialize());
            return oBase;
        }

        private static dsCubeSchema Schema()
        {
            var ds = new dsCubeSchema();
            var info = ds.dtCubeInfo.NewdtCubeInfoRow();
            // Non-nullable columns left null get an empty string or a zero of their type, so the
            // info row can be added with only the cube settings set.
            foreach (DataColumn c in ds.dtCubeInfo.Columns)
                if (!c.AllowDBNull && info.IsNull(c))
                    info[c] = c.DataType == typeof(string) ? (object)"" : Convert.ChangeType(0, c.DataType);
            info.TypeCube = Convert.ToInt16(eTypeCube.cubeFacture);
            info.Def_Measure_FieldName = "CA";
            info.PrimaryKeyTableCube = "IdLigne";
            ds.dtCubeInfo.AdddtCubeInfoRow(info);

            // Region is read through its join alias and falls back to TextNull, giving
            // ISNULL(Reg.Region, 'Sans région') in the select; its join text follows the cube
            // table in FROM.
            Champ(ds, "Region", r => { r.JoinAlias = "Reg"; r.HS_SQLJoin = "LEFT JOIN t_region Reg ON Reg.id = Cube.id_region"; r.TextNull = "Sans région"; });
            // A field with Cube_SQLSelect is selected as that expression in parentheses;
            // DateFacture and CA, without one, are read as Cube. plus their name.
            Champ(ds, "Famille", r => r.Cube_SQLSelect = "Cube.cod_famille");
            Champ(ds, "DateFacture", r => { });
            Champ(ds, "CA", r => { });
            Champ(ds, "Qte", r => r.Cube_SQLSelect = "Cube.qte * Cube.colisage");
            // AnneeN holds a condition, not a value: a measure naming it as FieldName_Gen sums its
            // typed field only where the condition holds.
            Champ(ds, "AnneeN", r => r.Cube_SQLSelect = "YEAR(Cube.DateFacture) = 2024");
            return ds;
        }

        /// <summary>
        /// Same default filling as in Schema, then p_Init sets the field's own columns before the
        /// row is added.
        /// </summary>
        private static void Champ(dsCubeSchema ds, string p_Nom, Action<dsCubeSchema.dtCubeChampRow> p_Init)
        {
            var r = ds.dtCubeChamp.NewdtCubeChampRow();
            foreach (DataColumn c in ds.dtCubeChamp.Columns)
                if (!c.AllowDBNull && r.IsNull(c))
                    r[c] = c.DataType == typeof(string) ? (object)"" : Convert.ChangeType(0, c.DataType);
            r.FieldName = p_Nom;
            p_Init(r);
            ds.dtCubeChamp.AdddtCubeChampRow(r);
        }

        private static claDataCubeExtractor Extracteur(claDataBase p_Base)
        {
            var oExtracteur = new claDataCubeExtractor(3, p_Base, Schema(), "TabCubeVentes");
            // Region and Famille, together with the time-axis field DateFacture, make up the
            // select and GROUP BY columns of the expected extraction.
            oExtracteur.ListeCat = new List<string> { "Region", "Famille" };
            var mesures = new dsCubeConfig.dtCubeMesureSelectDataTable();
            // Each triple gives the measure's alias, its typed field and its condition field. M1
            // sums CA, M2 sums Qte inside a CASE on AnneeN, and M3, with no field, is left out of
            // the select.
            foreach (string[] m in new[] { new[] { "M1", "CA", "" }, new[] { "M2", "Qte", "AnneeN" }, new[] { "M3", "", "" } })
            {
                var r = mesures.NewRow();
                foreach (DataColumn c in mesures.Columns)
                    if (!c.AllowDBNull && r.IsNull(c))
                        r[c] = c.DataType == typeof(string) ? (object)"" : Convert.ChangeType(0, c.DataType);
                r["CubeName"] = m[0];
                r["FieldName_Typ"] = m[1];
                r["FieldName_Gen"] = m[2];
                mesures.Rows.Add(r);
            }
            oExtracteur.dt_MesureSelectFull = mesures;
            // The start year on the DateFacture axis becomes YEAR(Cube.DateFacture) >= 2023 in the
            // where clause.
            oExtracteur.DateFactory.Criteres = new claStrCriteresDate { NomChamp_AxeTemporel = "DateFacture", Filtre_AnneeDeb = "2023" };
            return oExtracteur;
        }

        [Fact]
        public void FillCubeBuildsTheExtractionFromTheCubeConfiguration()
        {
            var oExtracteur = Extracteur(BaseSansServeur());
            // Bracketed field names in the selection filter are replaced by their SQL expressions,
            // so [Famille] becomes (Cube.cod_famille).
            oExtracteur.Filtre_Selection = "[Famille] <> 'X'";

            Assert.ThrowsAny<Exception>(() => oExtracteur.Fill_Cube(new DataSet(), eDemandeRequeteSQL.Standard));

            // The where clause joins the fixed condition, the axis year and the selection filter
            // with AND; GROUP BY lists the time axis before the categories.
            Assert.Equal(
                "SELECT ISNULL(Reg.Region, 'Sans région') AS [Region], (Cube.cod_famille) AS [Famille], Cube.DateFacture AS [DateFacture], " +
                "SUM(Cube.CA) AS [M1], SUM(CASE WHEN (YEAR(Cube.DateFacture) = 2024) THEN (Cube.qte * Cube.colisage) ELSE 0 END) AS [M2]" +
                " FROM TabCubeVentes Cube LEFT JOIN t_region Reg ON Reg.id = Cube.id_region" +
                " where StatutId=3 AND YEAR(Cube.DateFacture) >= 2023 AND ((Cube.cod_famille) <> 'X')" +
                " GROUP BY Cube.DateFacture, Reg.Region, (Cube.cod_famille)",
                oExtracteur.LastRequest);
            // After the failed execution, ErrorMsg names the cube table.
            Assert.Contains("TabCubeVentes", oExtracteur.ErrorMsg);
        }

        [Fact]
        public void WithoutADataSetTheExtractionIsCounted()
        {
            var oExtracteur = Extracteur(BaseSansServeur());

            // With a null data set and CompterLignes, the whole extraction is wrapped as the
            // derived table T and counted.
            Assert.ThrowsAny<Exception>(() => oExtracteur.Fill_Cube(null, eDemandeRequeteSQL.CompterLignes));

            Assert.StartsWith("SELECT COUNT(*) FROM (SELECT ", oExtracteur.LastRequest);
            Assert.EndsWith(") T", oExtracteur.LastRequest);
        }

        [Fact]
        public void AdvancedFilterConditionsOnSumsGoToHaving()
        {
            var oExtracteur = Extracteur(BaseSansServeur());
            // Each line of the advanced filter is a separate condition. Plain lines are ANDed into
            // the where clause, lines on SUM go to HAVING, and bracketed names are replaced, [CA]
            // by CA.
            oExtracteur.Filtre_Avance = "[Famille] <> 'Nord'\r\nSUM([CA]) > 100";

            // This call only builds the request; it returns normally on the unconnected base, so
            // it needs no ThrowsAny.
            oExtracteur.f_Construire_SQL_Extraction_db(eDemandeRequeteSQL.Standard);

            Assert.Contains(" AND (((Cube.cod_famille) <> 'Nord'))", oExtracteur.LastRequest);
            Assert.EndsWith(" HAVING (SUM(CA) > 100)", oExtracteur.LastRequest);
        }

        [Fact]
        public void DateKeywordsAreReplacedFromTheReferenceDate()
        {
            var oExtracteur = Extracteur(BaseSansServeur());
            // Keywords are computed from Date_Reference, a day in May. MOIS_DEBUT and MOIS_FIN
            // give the first and last day of May, MOIS_DEBUT;0;-2;M moves two months back to March
            // 1, ANNEE_DEBUT;1 gives January 1 of the previous year, and VAL_TRIMESTRE gives 2,
            // the quarter of May.
            oExtracteur.DateFactory.Date_Reference = new DateTime(2024, 5, 15);

            string sql = oExtracteur.Remplacer_MotsClesDates_SQL(
                "%[MOIS_DEBUT]% <= d AND d <= %[MOIS_FIN]% AND d >= %[MOIS_DEBUT;0;-2;M]% AND d < %[ANNEE_DEBUT;1]% AND m = %[VAL_TRIMESTRE]%");

            Assert.Equal("'2024-05-01 00:00:00.000' <= d AND d <= '2024-05-31 00:00:00.000' AND d >= '2024-03-01 00:00:00.000'" +
                         " AND d < '2023-01-01 00:00:00.000' AND m = 2", sql);
        }

        [Fact]
        public void FiscalYearKeywordsFollowTheExerciseMonth()
        {
            var oExtracteur = Extracteur(BaseSansServeur());
            oExtracteur.DateFactory.Date_Reference = new DateTime(2024, 2, 10);
            // Exercice_Mois 3 makes the fiscal year end in March. From a February reference, the
            // current fiscal year runs from April 1 of the previous calendar year to March 31 of
            // the current one.
            oExtracteur.DateFactory.Exercice_Mois = 3;

            string sql = oExtracteur.Remplacer_MotsClesDates_SQL("%[ANNEE_DEBUT_CELAANNEECI]% / %[MOIS_DEBUT_CEMOISCI]%");

            Assert.Equal("'2023-04-01 00:00:00.000' / '2024-03-31 00:00:00.000'", sql);
        }

        [Fact]
        public void TheTimeAxisWhereFollowsTheDateCriteria()
        {
            var oExtracteur = Extracteur(BaseSansServeur());
            var factory = oExtracteur.DateFactory;
            factory.NomSQL_AxeTemporel = "Cube.DateFacture";
            // A negative Exercice_Mois shifts the axis by its opposite, DATEADD(MONTH, 3, ...),
            // before YEAR and MONTH are taken. Quarters 2 to 3 become months 4 to 9, and the date
            // range ends with an exclusive bound on the day after Filtre_DateFin.
            factory.Exercice_Mois = -3;
            factory.Criteres = new claStrCriteresDate
            {
                Filtre_AnneeDeb = "2022", Filtre_TrimestreDeb = "2", Filtre_TrimestreFin = "3",
                Filtre_DateDeb = new DateTime(2022, 1, 1), Filtre_DateFin = new DateTime(2022, 12, 31)
            };

            Assert.Equal(
                " AND YEAR(DATEADD(MONTH, 3, Cube.DateFacture )) >= 2022 AND MONTH(DATEADD(MONTH, 3, Cube.DateFacture )) >= 4" +
                " AND MONTH(DATEADD(MONTH, 3, Cube.DateFacture )) <= 9 AND Cube.DateFacture>='2022-01-01' AND Cube.DateFacture<'2023-01-01'",
                factory.Construire_SQL_Where_Axe_Temporel());
        }
    }
}
