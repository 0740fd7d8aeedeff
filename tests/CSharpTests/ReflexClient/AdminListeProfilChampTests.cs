using System.Data;
using System.Reflection;
using System.Runtime.Serialization;
using CalreVo.Kernel;
using ReflexClient.Common;
using ReflexClient.ViewModels;
using Xunit;

namespace ReflexClient.Tests
{
    // Fields of a profile (WinAdminListeProfilChamp): the text typed in the search box filters
    // the list's view (dv_Liste.RowFilter) on the fields' names. The view model is made without
    // its constructor (it opens the user's session); its list table is built by Charger_dt_Liste.
    public class AdminListeProfilChampTests
    {
        [Fact]
        public void TheTypedSearchKeepsTheFieldsWhoseNameContainsIt()
        {
            var l_VM = (VM_AdminListeProfilChamp)FormatterServices.GetUninitializedObject(typeof(VM_AdminListeProfilChamp));
            l_VM.dt_Liste = new DataTable();
            l_VM.ds_Liste = new dsProfil1();
            typeof(VM_AdminListeProfilChamp).GetMethod("Charger_dt_Liste", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(l_VM, null);
            l_VM.dt_Liste.Rows.Add(1, true, true, false, "", "Sociétés", "Ville");
            l_VM.dt_Liste.Rows.Add(2, true, true, false, "", "Sociétés", "Code postal");

            var l_Soundex = new claSoundex();
            l_Soundex.InitSearchRank("vil");
            var l_Vue = new DataView(l_VM.dt_Liste);
            l_Vue.Table.CaseSensitive = false;
            l_Vue.RowFilter = l_VM.Construire_Filtre_soundex(l_Soundex, "vil");

            Assert.Equal(1, l_Vue.Count);
            Assert.Equal("Ville", l_Vue[0]["lib_champ"]);
        }
    }
}
