/*
 * Checks two request texts of the opportunity layer. Each checked list field, here a budget field
 * and a formatted one, is followed by a comma in the select. The product line detail reads its
 * columns from opport_prod through an @id_opport_prod parameter.
 */
using System.Data;
using ReflexClient.Common;
using ReflexClient.DataLayer;
using Xunit;

namespace ReflexClient.Tests.DataLayer
{
    [Collection("Base sans serveur")]
    public class OpportTests
    {
        [Fact]
        public void BudgetAndFormattedColumnsAreEachFollowedByAComma()
        {
            var dt = new dsListeConfig.dtListeChampDataTable();
            dt.AddNewRow("For_Budget_ID_CDA").Checked = true;
            dt.AddNewRow("ccl_number").Checked = true;
            var oBase = CubeExtractorTests.BaseSansServeur();
            oBase.Schema.Tables[eSchemaTable.crmd_opport_info] = new claSchemaTable { Nom_Table = "crmd_opport_info", Alias_Table = "opp" };
            var oOpport = new claDataOpport(3, new claUserInfo(), oBase) { dt_Champs = dt };

            // With Prepare, the call returns normally on the unconnected base, and LastRequest
            // holds the list query.
            oOpport.Fill_Liste_Parametrable_Opportunites(new DataSet(), eDemandeRequeteSQL.Prepare);

            Assert.Contains("For_Budget_ID_CDA as For_Budget_ID_CDA,", oOpport.LastRequest);
            Assert.Contains("ccl_number as ccl_number,", oOpport.LastRequest);
        }

        [Fact]
        public void TheProductLineDetailReadsTheValuesItsUpdateWritesByTheGivenId()
        {
            var oProd = new claDataOpportProd(3, CubeExtractorTests.BaseSansServeur());

            // Returns false on the unconnected base; the id 42 is bound as a parameter, not
            // written into the text.
            Assert.False(oProd.Fill_Detail_opport_prod(new dsOpportProd0(), 42));

            Assert.Equal("SELECT id_opport_prod, id_opport, id_product, valeur1, commentaire, valeur2, valeur3, ordre FROM opport_prod" +
                " WHERE id_opport_prod = @id_opport_prod", oProd.LastRequest);
        }
    }
}
