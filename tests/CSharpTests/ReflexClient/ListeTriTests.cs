using System.Data;
using System.Runtime.Serialization;
using ReflexClient.Models;
using ReflexClient.ViewModels;
using Xunit;

namespace ReflexClient.Tests
{
    // Sort order of a parameterisable list: the three sort fields chosen in the list's
    // configuration (viewListeDonneesConfig) become the sort of the list's view
    // (viewListeDonnees sets dv_Liste.Sort to Construire_SQL_Tri). The configuration view model
    // is made without its constructor (it reads the list's document) and given only its model.
    public class ListeTriTests
    {
        [Fact]
        public void TheChosenSortFieldsSortTheListInTheirOrderAndDirection()
        {
            var l_Config = (VM_ListeSocietesConfig)FormatterServices.GetUninitializedObject(typeof(VM_ListeSocietesConfig));
            var l_Model = new modelListeSocietesConfig();
            l_Model.sort_field0 = "ville"; l_Model.sort_asc0 = true;
            l_Model.sort_field1 = "nom societe"; l_Model.sort_asc1 = false;
            l_Config.Model = l_Model;

            var l_Table = new DataTable();
            l_Table.Columns.Add("ville");
            l_Table.Columns.Add("nom societe");
            l_Table.Rows.Add("Lyon", "Alpha");
            l_Table.Rows.Add("Brest", "Zeta");
            l_Table.Rows.Add("Lyon", "Omega");
            var l_Vue = new DataView(l_Table) { Sort = l_Config.Construire_SQL_Tri() };

            Assert.Equal(new[] { "Zeta", "Omega", "Alpha" }, new[] { l_Vue[0]["nom societe"], l_Vue[1]["nom societe"], l_Vue[2]["nom societe"] });
        }
    }
}
