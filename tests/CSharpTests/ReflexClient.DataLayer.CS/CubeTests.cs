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
            // A server base whose connection is built from its settings; no server answers on localhost.
            var oBase = new claDataBaseServeur
            {
                Srv_Host = "localhost", Srv_DataBaseName = "ReflexServeur", Srv_Login = "reflex", Srv_Password = "reflex",
                Srv_Connection_TimeOut = 2
            };
            Assert.False(oBase.Initialize());
            var ds = new dsCubeSchema();
            var info = ds.dtCubeInfo.NewdtCubeInfoRow();
            foreach (DataColumn c in ds.dtCubeInfo.Columns)
                if (!c.AllowDBNull && info.IsNull(c))
                    info[c] = c.DataType == typeof(string) ? (object)"" : Convert.ChangeType(0, c.DataType);
            ds.dtCubeInfo.AdddtCubeInfoRow(info);
            var oCube = new claDataCube(3, oBase, ds, "CubeVentes");

            Assert.ThrowsAny<Exception>(() => oCube.Update_Colonne_Configurable_TableCube("Bloc", "'Nord'", "Region = 1", eDemandeRequeteSQL.Executer));

            Assert.Equal("Update CubeVentes Set Bloc='Nord'  From CubeVentes  WHERE  Id_env = 3 AND Region = 1 ; Select @@Rowcount; ", oCube.LastRequest);
        }
    }
}
