/*
 * Checks that both detail fills of claDataXmldoc read a whole document or a whole part by its id
 * through a parameter, and return false on the unconnected base. Xmldoc gives each test a base
 * whose schema maps crmd_xmldoc to the alias doc.
 */
using ReflexClient.Common;
using ReflexClient.DataLayer;
using Xunit;

namespace ReflexClient.Tests.DataLayer
{
    [Collection("Base sans serveur")]
    public class XmldocTests
    {
        private static claDataXmldoc Xmldoc()
        {
            var oBase = CubeExtractorTests.BaseSansServeur();
            oBase.Schema.Tables[eSchemaTable.crmd_xmldoc] = new claSchemaTable { Nom_Table = "crmd_xmldoc", Alias_Table = "doc" };
            return new claDataXmldoc(3, new claUserInfo(), oBase);
        }

        [Fact]
        public void TheDetailFillReadsTheDocumentOfTheGivenId()
        {
            var oXmldoc = Xmldoc();

            Assert.False(oXmldoc.Fill_Detail_Xmldoc(new dsXmldoc0(), 42));

            // The document query's parameter is @nid_xmldoc, and whatever binds it must use that
            // exact name.
            Assert.Equal("SELECT * FROM crmd_xmldoc WHERE (id_xmldoc = @nid_xmldoc)", oXmldoc.LastRequest);
        }

        [Fact]
        public void ThePartDetailFillReadsThePartOfTheGivenId()
        {
            var oXmldoc = Xmldoc();

            Assert.False(oXmldoc.Fill_Detail_Xmldoc_part(new dsXmldoc0(), 42));

            // The part is read from crmd_xmldoc_part by @id_xmldoc_part.
            Assert.Equal("SELECT * FROM crmd_xmldoc_part WHERE (id_xmldoc_part = @id_xmldoc_part)", oXmldoc.LastRequest);
        }
    }
}
