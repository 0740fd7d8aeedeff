using System.Data;
using System.Runtime.Serialization;
using ReflexClient.Models;
using ReflexClient.ViewModels;
using Xunit;

namespace ReflexClient.Tests
{
    // Quick filters of the tasks list (panFiltreRapideTaches): the filter built from the
    // configuration, without its table alias, is applied here to a table whose dates are texts in
    // the form of the filter's literals, 1900-01-01 standing for no date as in claAppTache. The
    // configuration view model is made without its constructor (it reads the session's cache) and
    // given only its model, every owner, status and priority ticked and no horizon.
    public class ListeTachesConfigTests
    {
        private static DataView Taches(bool p_Sans_Echeance, bool p_Non_Planifie)
        {
            var l_Config = (VM_ListeTachesConfig)FormatterServices.GetUninitializedObject(typeof(VM_ListeTachesConfig));
            l_Config.Model = new modelListeTachesConfig
            {
                id_user_agenda = -1, id_user_creation = -1, id_type_tache = -1,
                sld_horizon_echeance = 53, sld_horizon_planif = 53,
                chk_prop_moi_cree_moi = true, chk_prop_moi_cree_autre = true, chk_prop_autre_cree_moi = true, chk_prop_autre_cree_autre = true,
                chk_statut_non_commence = true, chk_statut_en_cours = true, chk_statut_en_attente = true, chk_statut_termine = true, chk_statut_abandonne = true,
                chk_priorite_1 = true, chk_priorite_2 = true, chk_priorite_3 = true, chk_priorite_4 = true, chk_priorite_5 = true,
                chk_sans_echeance = p_Sans_Echeance, chk_non_planifie = p_Non_Planifie
            };
            string l_Filtre = "";
            l_Config.Construire_SQL_Filtres_rapides(ref l_Filtre);

            var l_Table = new DataTable();
            l_Table.Columns.Add("Titre");
            l_Table.Columns.Add("Date_Echeance");
            l_Table.Columns.Add("Date_Planification");
            l_Table.Rows.Add("sans date", "19000101", "1900-01-01");
            l_Table.Rows.Add("datee", "20300301", "2030-02-01");
            return new DataView(l_Table) { RowFilter = l_Filtre.Replace("xtgi.", "") };
        }

        [Fact]
        public void LeavingWithoutDueDateUntickedKeepsTheTasksThatHaveOne()
        {
            DataView l_Vue = Taches(false, true);
            Assert.Equal(1, l_Vue.Count);
            Assert.Equal("datee", l_Vue[0]["Titre"]);
        }

        [Fact]
        public void LeavingNotPlannedUntickedKeepsThePlannedTasks()
        {
            DataView l_Vue = Taches(true, false);
            Assert.Equal(1, l_Vue.Count);
            Assert.Equal("datee", l_Vue[0]["Titre"]);
        }
    }
}
