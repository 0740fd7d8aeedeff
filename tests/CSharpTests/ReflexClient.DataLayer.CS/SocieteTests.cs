/*
 * Checks the parametrable company list query. The count form starts from the schema's table and
 * alias and keeps the list filter, and the company key is tested only once ListeParam_Id_Societe
 * is set. Prepare adds a CPS_RECENT column built from Date_Recent.
 */
using System;
using System.Data;
using ReflexClient.Common;
using ReflexClient.DataLayer;
using Xunit;

namespace ReflexClient.Tests.DataLayer
{
    [Collection("Base sans serveur")]
    public class SocieteTests
    {
        /// <summary>
        /// Each test gets its own unconnected base, with crmd_societe under the alias soc and an
        /// empty field list.
        /// </summary>
        private static claDataSociete Societe()
        {
            var oBase = CubeExtractorTests.BaseSansServeur();
            oBase.Schema.Tables[eSchemaTable.crmd_societe] = new claSchemaTable { Nom_Table = "crmd_societe", Alias_Table = "soc", Col_Cle = "id_societe" };
            return new claDataSociete(3, new claUserInfo(), oBase) { dt_Champs = new dsListeConfig.dtListeChampDataTable() };
        }

        [Fact]
        public void ParametrableListKeepsOneCompanyOnlyWhenAsked()
        {
            var oSociete = Societe();
            oSociete.ListeParam_Filtre = "(soc.ville = 'Lyon')";

            Assert.ThrowsAny<Exception>(() => oSociete.Fill_Liste_Parametrable_Societes(new DataSet(), eDemandeRequeteSQL.Count));
            Assert.StartsWith("Select count(*) from crmd_societe soc ", oSociete.LastRequest);
            Assert.Contains("(soc.ville = 'Lyon')", oSociete.LastRequest);
            // With no company id set, no condition on the key is added.
            Assert.DoesNotContain("soc.id_societe", oSociete.LastRequest);

            // The same object is reused, so setting the id is the only change between the two
            // requests.
            oSociete.ListeParam_Id_Societe = 12;
            Assert.ThrowsAny<Exception>(() => oSociete.Fill_Liste_Parametrable_Societes(new DataSet(), eDemandeRequeteSQL.Count));
            Assert.Contains("(soc.id_societe = 12)", oSociete.LastRequest);
        }

        [Fact]
        public void ParametrableListMarksRecentTheCompaniesValidAtTheRecentDate()
        {
            var oSociete = Societe();
            // A company counts as recent when Date_Recent falls strictly between soc._Debut and
            // soc._Fin, with the date written as yyyy-MM-dd.
            oSociete.Date_Recent = new DateTime(2024, 3, 15);

            oSociete.Fill_Liste_Parametrable_Societes(new DataSet(), eDemandeRequeteSQL.Prepare);

            Assert.Contains("(soc._Debut < '2024-03-15' AND soc._Fin > '2024-03-15') as CPS_RECENT", oSociete.LastRequest);
        }
    }
}
