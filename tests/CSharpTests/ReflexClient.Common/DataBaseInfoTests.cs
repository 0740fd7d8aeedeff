/*
 * Checks the label of claDataBaseInfo, its gateway test, its CompareTo result and two name
 * validators.
 */
using ReflexClient.Common;
using Xunit;

namespace ReflexClient.Tests
{
    public class DataBaseInfoTests
    {
        private static claDataBaseInfo Base(string p_Source, string p_Serveur, string p_Nom)
        {
            return new claDataBaseInfo { Source = p_Source, Moteur = "sql", DataSourceName = p_Serveur, DataBaseName = p_Nom, Login = "sa" };
        }

        [Fact]
        public void DescribesABaseAndTellsAGatewayAndAChangedConnection()
        {
            claDataBaseInfo l_Info = Base("erp", "srv01", "gestion");

            // The first letter of the source is upper-cased, and server and base are joined by //.
            Assert.Equal(" - Erp - srv01//gestion", l_Info.Libelle_Base);
            Assert.False(l_Info.EstBasePasserelle());
            Assert.True(Base("PASRL", "srv01", "gestion").EstBasePasserelle());
            Assert.True(Base("REFLX", "srv01", "gestion").EstBasePasserelle());

            // The cube form reads -1 as "same connection" and 0 as "changed".
            Assert.Equal(-1, l_Info.CompareTo(Base("ERP", "SRV01", "gestion")));
            Assert.Equal(0, l_Info.CompareTo(Base("erp", "srv01", "compta")));
        }

        /// <summary>
        /// A space fails both checks. 1base passes only the server check, and ab1 passes only the
        /// plain one.
        /// </summary>
        [Theory]
        [InlineData("base_1", true, true)]
        [InlineData("1base", false, true)]
        [InlineData("ab1", true, false)]
        [InlineData("ma base", false, false)]
        public void ChecksTheNamesOfDataBases(string p_Nom, bool p_Valide, bool p_ValideServeur)
        {
            Assert.Equal(p_Valide, claDataBaseInfo.IsValidDataBaseName(p_Nom));
            Assert.Equal(p_ValideServeur, claDataBaseInfo.IsValidServerDataBaseName(p_Nom));
        }
    }
}
