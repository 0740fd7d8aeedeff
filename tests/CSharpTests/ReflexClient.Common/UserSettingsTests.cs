/*
 * Round-trips the user's settings through files written under a temporary configuration folder.
 * claXmlIniManager writes the global user file that a new claBag reads, UserGlobalSettings saves
 * the last base and preferences for the next claBag, and claUserBaseSettings keeps one file per
 * base name. The constructor redirects XDG_CONFIG_HOME before each test, and Dispose restores it
 * and deletes the folder, so no test sees another's files. The named xUnit collection keeps these
 * tests from running in parallel with others in that collection.
 */
using System;
using System.IO;
using CalreVo.Kernel;
using ReflexClient.Common;
using Xunit;

namespace ReflexClient.Tests
{
    /// <summary>
    /// The user's settings file lives in the application-data folder; under Mono that folder
    /// follows XDG_CONFIG_HOME, which the tests point at a folder of their own.
    /// </summary>
    [Collection("UserSettingsFolder")]
    public class UserSettingsTests : IDisposable
    {
        /// <summary>
        /// xUnit creates one instance per test, so each test gets a new GUID and its own folder.
        /// </summary>
        private readonly string _Dossier = Path.Combine(Path.GetTempPath(), "p006_settings_" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// Kept so Dispose can put the variable back as it was, including null when it was unset.
        /// </summary>
        private readonly string _Ancien = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME");

        public UserSettingsTests()
        {
            Directory.CreateDirectory(_Dossier);
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", _Dossier);
        }

        public void Dispose()
        {
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", _Ancien);
            // Deleted recursively because the tests leave settings files inside.
            Directory.Delete(_Dossier, true);
        }

        [Fact]
        public void TheBagReadsTheServerSwitchesAndKeepsLastBaseAndPreferences()
        {
            // The switches and a preference are written straight into the global file before any
            // claBag exists, to check what claBag reads from it.
            claXmlIniManager l_Fichier = new claXmlIniManager();
            l_Fichier.Init_UserFolderGlobal();
            l_Fichier.SetValue("Commutateurs", "sqlserver_instance", "SQLEXPRESS");
            l_Fichier.SetValue("Commutateurs", "sqlserver_timeout_server", "45");
            l_Fichier.SetValue("Preferences", "pref_nb_jours_recent", "12");
            l_Fichier.Save();

            claBag l_Bag = new claBag(false);
            // The instance name comes back with a leading backslash, and the timeout text "45" is
            // read as the number 45.
            Assert.Equal(@"\SQLEXPRESS", l_Bag.GlobalInfo.SQLServer_Instance);
            Assert.Equal(45, l_Bag.GlobalInfo.SQLServer_TimeOut_Server);

            l_Bag.UserGlobalSettings.Load("fr");
            Assert.Equal(12, l_Bag.UserGlobalSettings.NbJours_Recent);
            // Date_Recent is today minus NbJours_Recent, here 12 days back.
            Assert.Equal(DateTime.Today.AddDays(-12), l_Bag.UserGlobalSettings.Date_Recent);
            l_Bag.UserGlobalSettings.Save_LastBase("Base_2");
            l_Bag.UserGlobalSettings.NbJours_Nouveau = 5;
            l_Bag.UserGlobalSettings.Tableur.Numero_Port = 9200;
            l_Bag.UserGlobalSettings.Save_Preferences();

            // A second bag reads the files again, so these values must have been saved, not only
            // kept in memory.
            claBag l_Suivant = new claBag(false);
            l_Suivant.UserGlobalSettings.Load("fr");
            Assert.Equal("Base_2", l_Suivant.UserGlobalSettings.Lastbase);
            Assert.Equal(5, l_Suivant.UserGlobalSettings.NbJours_Nouveau);
            Assert.Equal(12, l_Suivant.UserGlobalSettings.NbJours_Recent);
            Assert.Equal(9200, l_Suivant.UserGlobalSettings.Tableur.Numero_Port);
        }

        [Fact]
        public void AFirstStartWritesTheServerSwitchesWhereTheyAreRead()
        {
            // A bag built with no settings file yet writes the default switches: an empty instance
            // and a timeout of 15.
            new claBag(false);

            claXmlIniManager l_Fichier = new claXmlIniManager();
            l_Fichier.Load_UserFolderGlobal();
            Assert.Equal("", l_Fichier.GetValue("Commutateurs", "sqlserver_instance", "absent"));
            Assert.Equal("15", l_Fichier.GetValue("Commutateurs", "sqlserver_timeout_server", "absent"));

            claBag l_Suivant = new claBag(false);
            l_Suivant.UserGlobalSettings.Load("en");
            Assert.Equal(15, l_Suivant.GlobalInfo.SQLServer_TimeOut_Server);
            // An empty instance gets no leading backslash, unlike the named instance in the
            // previous test.
            Assert.Equal("", l_Suivant.GlobalInfo.SQLServer_Instance);
            // With no base ever saved, Lastbase defaults to Base_1.
            Assert.Equal("Base_1", l_Suivant.UserGlobalSettings.Lastbase);
        }

        [Fact]
        public void TheSettingsOfABaseAreKeptInTheirOwnFile()
        {
            claUserBaseSettings l_Reglages = new claUserBaseSettings();
            l_Reglages.Load_File_Of_Base("crm_test");
            l_Reglages.Load_User(true);
            // With no file for the base yet, the working date starts at today.
            Assert.Equal(DateTime.Today, l_Reglages.Date_jour_base);
            l_Reglages.Save_Login("martin", "secret");
            l_Reglages.Set_Date_jour_base(new DateTime(2019, 12, 31));
            l_Reglages.Pref_Agenda_Heure_Debut_Travail = new TimeSpan(7, 30, 0);
            l_Reglages.Save_Preferences();

            // A fresh object loading the same base name must find the login, the working date and
            // the start of work hours saved above.
            claUserBaseSettings l_Relu = new claUserBaseSettings();
            l_Relu.Load_File_Of_Base("crm_test");
            l_Relu.Load_User(true);
            Assert.Equal("martin", l_Relu.Login);
            Assert.Equal(new DateTime(2019, 12, 31), l_Relu.Date_jour_base);
            Assert.Equal(new TimeSpan(7, 30, 0), l_Relu.Pref_Agenda_Heure_Debut_Travail);

            // Kill_File_Of_Base removes the base's file, so the next load finds an empty login.
            l_Relu.Kill_File_Of_Base();
            claUserBaseSettings l_Vide = new claUserBaseSettings();
            l_Vide.Load_File_Of_Base("crm_test");
            Assert.Equal("", l_Vide.Login);
        }
    }
}
