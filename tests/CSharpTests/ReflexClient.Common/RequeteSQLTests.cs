/*
 * Checks that claRequeteSQL, given a schema table's name and alias, builds a plain select for an
 * execution request and a count(*) for a counting request, with no where clause because no
 * condition was added.
 */
using ReflexClient.Common;
using Xunit;

namespace ReflexClient.Tests
{
    public class RequeteSQLTests
    {
        [Fact]
        public void AListOrCountQueryWithoutConditionHasNoWhere()
        {
            claSchemaTable l_Table = new claSchemaTable { Nom_Table = "crmd_societe", Alias_Table = "soc" };
            claRequeteSQL l_Requete = new claRequeteSQL();
            l_Requete.AddSelect("soc.lib_societe");

            l_Requete.ListeParam_Construire_Requete(eDemandeRequeteSQL.Execution, false, l_Table);
            Assert.Equal("Select soc.lib_societe from crmd_societe soc", l_Requete.Command.Trim());

            // The same request object is rebuilt for a second kind of request, and the added
            // select column gives way to count(*).
            l_Requete.ListeParam_Construire_Requete(eDemandeRequeteSQL.ComptageOuTest, false, l_Table);
            Assert.Equal("Select count(*) from crmd_societe soc", l_Requete.Command.Trim());
        }
    }
}
