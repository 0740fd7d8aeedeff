using System;
using System.Data;
using System.Globalization;
using System.Reflection;
using System.Runtime.Serialization;
using ReflexClient.Models;
using ReflexClient.ViewModels;
using Xunit;

namespace ReflexClient.Tests
{
    // Quick filters of the notes list (panFiltreRapideNotes): the filter built from the
    // configuration is applied here to a table whose creation dates are 'yyyyMMdd' texts, the
    // form DateToSQLServer gives them, so that they compare in date order. The configuration view
    // model is made without its constructor (it reads the session's cache) and given only its
    // model and its slider steps.
    public class ListeNotesConfigTests
    {
        private static string Filtre(modelListeNotesConfig p_Model)
        {
            var l_Config = (VM_ListeNotesConfig)FormatterServices.GetUninitializedObject(typeof(VM_ListeNotesConfig));
            typeof(VM_ListeNotesConfig).GetField("_tabSliderHorizon", BindingFlags.NonPublic | BindingFlags.Instance)
                .SetValue(l_Config, new[] { 0, 1, 2, 3, 6, 9, 12, 18, 24, int.MaxValue });
            l_Config.Model = p_Model;
            string l_Filtre = "";
            l_Config.Construire_SQL_Filtres_rapides(ref l_Filtre);
            return l_Filtre;
        }

        private static DataTable Notes(params int[] p_Mois)
        {
            var l_Table = new DataTable();
            l_Table.Columns.Add("DT_CREAT");
            l_Table.Columns.Add("ASC_PATH_FILE");
            foreach (int l_Mois in p_Mois)
                l_Table.Rows.Add(DateTime.Now.AddMonths(-l_Mois).ToString("yyyyMMdd", CultureInfo.InvariantCulture), null);
            return l_Table;
        }

        [Fact]
        public void TheNotesCreatedWithinTheMaximumHorizonAreKept()
        {
            // upper step 3: notes of the last 3 months
            var l_Vue = new DataView(Notes(1, 2, 6)) { RowFilter = Filtre(new modelListeNotesConfig { sld_horizon_creation_max = 3 }) };
            Assert.Equal(2, l_Vue.Count);
        }

        [Fact]
        public void ARangeOfCreationHorizonsKeepsTheNotesCreatedWithinIt()
        {
            // steps 3 and 6: notes created between 12 and 3 months ago
            var l_Vue = new DataView(Notes(1, 6, 18)) { RowFilter = Filtre(new modelListeNotesConfig { sld_horizon_creation_min = 3, sld_horizon_creation_max = 6 }) };
            Assert.Equal(1, l_Vue.Count);
            Assert.Equal(DateTime.Now.AddMonths(-6).ToString("yyyyMMdd", CultureInfo.InvariantCulture), l_Vue[0]["DT_CREAT"]);
        }

        [Fact]
        public void AttachmentsOnlyKeepsTheNotesWithAnAttachment()
        {
            DataTable l_Table = Notes(1, 2);
            l_Table.Rows[0]["ASC_PATH_FILE"] = "offre.pdf";
            var l_Vue = new DataView(l_Table) { RowFilter = Filtre(new modelListeNotesConfig { sld_horizon_creation_max = 9, chk_pj_uniquement = true }) };
            Assert.Equal(1, l_Vue.Count);
            Assert.Equal("offre.pdf", l_Vue[0]["ASC_PATH_FILE"]);
        }
    }
}
