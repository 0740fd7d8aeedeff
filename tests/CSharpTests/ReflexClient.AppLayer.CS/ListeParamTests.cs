/*
 * Checks how the list-parameter classes build a new list from a dsListeConfig, read their
 * configuration file, and narrow or read back the fields they show. Each test instance points
 * XDG_CONFIG_HOME at its own temporary folder before it builds a claBag set to French, and Dispose
 * puts the old value back and deletes that folder. Tests that need a file write it into the Config
 * folder under the application's base directory and delete it in a finally block, so other tests
 * never find it there.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using ReflexClient.AppLayer;
using ReflexClient.Common;
using Xunit;

namespace ReflexClient.Tests
{
    /// <summary>
    /// List parameters of 005: the fields a list shows, sorts and filters on, built from its configuration.
    /// The bag reads the user's settings, so the settings folder is redirected as in 006's tests.
    /// </summary>
    [Collection("UserSettingsFolder")]
    public class ListeParamTests : IDisposable
    {
        /// <summary>
        /// A new GUID per test instance, so runs do not share settings files.
        /// </summary>
        private readonly string _Dossier = Path.Combine(Path.GetTempPath(), "p004e_listeparam_" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// Restored in Dispose; if it was null, setting it back to null removes the variable again.
        /// </summary>
        private readonly string _Ancien = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME");
        /// <summary>
        /// The list classes look for their configuration files in this folder. It is created when
        /// needed and never deleted; only the files written into it are removed.
        /// </summary>
        private readonly string _Config = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Config");
        private readonly claBag _Bag;

        public ListeParamTests()
        {
            Directory.CreateDirectory(_Dossier);
            // Set before claBag is built, so the bag reads its settings from the temporary folder.
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", _Dossier);
            _Bag = new claBag(false);
            // With French set, the configuration file names end in fr and the header texts are
            // French.
            _Bag.Local.Language = "fr";
        }

        public void Dispose()
        {
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", _Ancien);
            Directory.Delete(_Dossier, true);
        }

        /// <summary>
        /// One field row per tuple. PickerPosition counts from 1 in argument order, and Width is
        /// ten times that position, so the first field is 10 wide and the second 20.
        /// </summary>
        private static dsListeConfig Config(params (string Champ, bool Coche, int Ordre, string Groupe)[] p_Champs)
        {
            dsListeConfig l_ds = new dsListeConfig();
            int l_Position = 0;
            foreach (var l_Champ in p_Champs)
            {
                dsListeConfig.dtListeChampRow l_Row = l_ds.dtListeChamp.AddNewRow(l_Champ.Champ);
                l_Row.Checked = l_Champ.Coche;
                l_Row.Order = l_Champ.Ordre;
                l_Row.Width = 10 * (l_Position + 1);
                l_Row.GroupName = l_Champ.Groupe;
                l_Row.PickerPosition = ++l_Position;
                l_Row.GridEnabled = true;
                l_Row.FilterEnabled = true;
            }
            return l_ds;
        }

        [Fact]
        public void ANewListShowsTheCheckedFieldsOfItsConfigurationInTheirOrder()
        {
            claAppListeParamAbsences l_Liste = new claAppListeParamAbsences(_Bag, null);
            // Order decides the sequence, not position: date_debut (order 1) comes before titre
            // (2). motif is unchecked and cache has order -1, so neither is shown.
            l_Liste.dsListeConfig = Config(("titre", true, 2, "Info_bulle"), ("date_debut", true, 1, "Info_bulle"),
                                           ("motif", false, 3, "Info_bulle"), ("cache", true, -1, "Info_bulle"));

            claXMLListeParamRoot l_Nouvelle = l_Liste.Get_New_ListeParam();

            Assert.IsType<claXMLListeParamAbsences>(l_Nouvelle);
            Assert.Equal(new[] { "date_debut", "titre" }, l_Nouvelle.Tableau_Champs.Select(c => c.FieldName));
            // Widths follow each row's place in the configuration: date_debut was second (20) and
            // titre first (10).
            Assert.Equal(new[] { 20, 10 }, l_Nouvelle.Tableau_Champs.Select(c => c.Width));
        }

        [Fact]
        public void ANewListOfItsOwnDefaultsKeepsOnlyFieldsOfTheConfigurationAndSortsOnThem()
        {
            claAppListeParamAnnonces l_Liste = new claAppListeParamAnnonces(_Bag, null);
            // Both fields are unchecked with order -1, yet the new list shows them in its own
            // order, NumAgence first, and sorts on NumAgence at order 0, ascending.
            l_Liste.dsListeConfig = Config((claXMLListeParamAnnonces.c_Col_NumDevise, false, -1, "Info_bulle"),
                                           (claXMLListeParamAnnonces.c_Col_NumAgence, false, -1, "Info_bulle"));

            claXMLListeParamRoot l_Nouvelle = l_Liste.Get_New_ListeParam();

            Assert.IsType<claXMLListeParamAnnonces>(l_Nouvelle);
            Assert.Equal(new[] { claXMLListeParamAnnonces.c_Col_NumAgence, claXMLListeParamAnnonces.c_Col_NumDevise },
                         l_Nouvelle.Tableau_Champs.Select(c => c.FieldName));
            claXMLListeParamTri l_Tri = Assert.Single(l_Nouvelle.Tableau_Tri);
            Assert.Equal(claXMLListeParamAnnonces.c_Col_NumAgence, l_Tri.FieldName);
            Assert.Equal(0, l_Tri.Ordre);
            Assert.True(l_Tri.Ascendant);

            // A sort on a field the configuration lacks is not kept.
            l_Liste.dsListeConfig = Config((claXMLListeParamAnnonces.c_Col_NumDevise, false, -1, "Info_bulle"));
            Assert.Empty(l_Liste.Get_New_ListeParam().Tableau_Tri);
        }

        [Fact]
        public void ReadingTheConfigurationAddsTheCreationFieldsAndOnlyFieldsOfTheListsGroupsStayFilterable()
        {
            Directory.CreateDirectory(_Config);
            string l_Fichier = Path.Combine(_Config, "LISTEPARAM_GROUPESfr.xml");
            // One field in group Principal and one in group Retire, written as the French file the
            // group list reads.
            Config(("lib_groupe", true, 1, "Principal"), ("ancien", true, 2, "Retire")).WriteXml(l_Fichier);
            try
            {
                claAppListeParamGroupes l_Liste = new claAppListeParamGroupes(_Bag, null);
                // Reads the file written above and adds the creation fields. __date_modif takes
                // picker position 3, right after the two configured fields.
                l_Liste.Initialiser();
                dsListeConfig.dtListeChampDataTable l_Champs = l_Liste.dsListeConfig.dtListeChamp;

                // A group is masculine: "Modifié le"; the creation fields come after the configured ones.
                dsListeConfig.dtListeChampRow l_Modif = l_Champs.FindByFieldName("__date_modif");
                Assert.Equal("Modifié le", l_Modif.HeaderText);
                Assert.Equal(3, l_Modif.PickerPosition);
                Assert.Equal("Créé le", l_Champs.FindByFieldName("__date_creation").HeaderText);
                Assert.True(l_Modif.FilterEnabled);

                // Only fields in the list's groups stay enabled. ancien, in group Retire, loses
                // both filter and grid, and __date_modif, filterable before this call, is disabled
                // as well.
                l_Liste.Desactiver_champs_hors_groupe(l_Champs, l_Liste.Get_table_Groupes());

                Assert.True(l_Champs.FindByFieldName("lib_groupe").FilterEnabled);
                Assert.False(l_Champs.FindByFieldName("ancien").FilterEnabled);
                Assert.False(l_Champs.FindByFieldName("ancien").GridEnabled);
                Assert.False(l_Modif.FilterEnabled);
            }
            finally
            {
                File.Delete(l_Fichier);
            }
        }

        [Fact]
        public void TheAbsenceListReadsItsConfigurationFileInTheUsersLanguage()
        {
            Directory.CreateDirectory(_Config);
            // The absence list reads ListesConfig with the language suffix, not a file named after
            // the list like the group list does.
            string l_Fichier = Path.Combine(_Config, "ListesConfigfr.xml");
            Config(("titre", true, 1, "Info_bulle")).WriteXml(l_Fichier);
            try
            {
                claAppListeParamAbsences l_Liste = new claAppListeParamAbsences(_Bag, null);
                l_Liste.Initialiser();
                Assert.NotNull(l_Liste.dsListeConfig.dtListeChamp.FindByFieldName("titre"));
            }
            finally
            {
                File.Delete(l_Fichier);
            }
        }

        [Fact]
        public void TheShownFieldsAreReadBackFromTheConfigurationAndAChangeIsReported()
        {
            claAppListeParamGroupes l_Liste = new claAppListeParamGroupes(_Bag, null);
            // soundex has order 1 and lib_groupe order 2, so reading back reverses the table.
            // favori is unchecked and stays out.
            dsListeConfig l_Config = Config(("lib_groupe", true, 2, "Principal"), ("soundex", true, 1, "Principal"), ("favori", false, 3, "Principal"));
            List<claXMLListeParamChamp> l_Tableau = new List<claXMLListeParamChamp>
            {
                new claXMLListeParamChamp("lib_groupe"), new claXMLListeParamChamp("soundex")
            };

            // True when the table was changed. The second call finds it already in order and
            // returns false.
            Assert.True(l_Liste.Liste_Recuperer_Champs(l_Config.dtListeChamp, l_Tableau));
            Assert.Equal(new[] { "soundex", "lib_groupe" }, l_Tableau.Select(c => c.FieldName));
            Assert.False(l_Liste.Liste_Recuperer_Champs(l_Config.dtListeChamp, l_Tableau));
        }
    }
}
