using ReflexClient.Common;
using ReflexClient.DataLayer;
using Xunit;

namespace ReflexClient.Tests.DataLayer
{
    [Collection("Base sans serveur")]
    public class XmldocTests
    {
        [Fact]
        public void TheDetailFillReadsTheDocumentOfTheGivenId()
        {
            var oBase = CubeExtractorTests.BaseSansServeur();
            oBase.Schema.Tables[eSchemaTable.crmd_xmldoc] = new claSchemaTable { Nom_Table = "crmd_xmldoc", Alias_Table = "doc" };
            var oXmldoc = new claDataXmldoc(3, new claUserInfo(), oBase);

            Assert.False(oXmldoc.Fill_Detail_Xmldoc(new dsXmldoc0(), 42));

            Assert.Equal("SELECT * FROM crmd_xmldoc WHERE (id_xmldoc = @nid_xmldoc)", oXmldoc.LastRequest);
        }
    }
}
