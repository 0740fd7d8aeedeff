/*
 * Checks that Update_Colonne_Configurable_TableCube writes an update of one column of the cube
 * table, followed by a select of the affected row count. The update is limited to the environment
 * given to claDataCube and to the caller's condition. The info row is filled with defaults only so
 * the schema has one.
 */
using System;
using System.Data;
using ReflexClient.Common;
using ReflexClient.DataLayer;
using Xunit;

namespace ReflexClient.Tests.DataLayer
{
    [Collection("Base sans serveur")]
    public class CubeTests
    {
        [Fact]
        public void ConfigurableColumnUpdateSendsAPlainUpdateOfTheCubeTable()
        {
            var oBase = CubeExtractorTests.BaseSansServeur();
            var ds = new dsCubeSchema();
            var info = ds.dtCubeInfo.NewdtCubeInfoRow();
            foreach (DataColumn c in ds.dtCubeInfo.Columns)
                if (!c.AllowDBNull && info.IsNull(c))
                    info[c] = c.DataType == typeof(string) ? (object)"" : Convert.ChangeType(0, c.DataType);
            ds.dtCubeInfo.AdddtCubeInfoRow(info);
            var oCube = new claDataCube(3, oBase, ds, "CubeVentes");

            // The value arrives already quoted and goes into the SQL as given; the execution
            // throws on the unconnected base.
            Assert.ThrowsAny<Exception>(() => oCube.Update_Colonne_Configurable_TableCube("Bloc", "'Nord'", "Region = 1", eDemandeRequeteSQL.Executer));

            Assert.Equal("Update CubeVentes Set Bloc='Nord'  From CubeVentes  WHERE  Id_env = 3 AND Region = 1 ; Select @@Rowcount; ", oCube.LastRequest);
        }
    }
}
