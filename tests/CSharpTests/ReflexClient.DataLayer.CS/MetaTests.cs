/*
 * Checks that Fill_Detail_Meta_Data_ById reads the meta data view through the parameters @rid and
 * @id_env rather than inline values. It returns false instead of throwing when no server answers.
 */
using ReflexClient.Common;
using ReflexClient.DataLayer;
using Xunit;

namespace ReflexClient.Tests.DataLayer
{
    [Collection("Base sans serveur")]
    public class MetaTests
    {
        [Fact]
        public void DetailFillByIdBindsTheIdAndReportsTheServerError()
        {
            var oBase = CubeExtractorTests.BaseSansServeur();
            var oMeta = new claDataMeta(3, eSchemaTable.crmd_contact, oBase);

            Assert.False(oMeta.Fill_Detail_Meta_Data_ById(new dsMetaData0(), 12));
            Assert.Equal("select * from VUE_CRMD_META_DATA where RID = @rid and ID_ENV = @id_env", oMeta.LastRequest);
        }
    }
}
