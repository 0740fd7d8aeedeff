/*
 * Chooses a batch or an interactive run from the command line, and in both hooks assembly
 * resolution so ReflexCube assemblies load from a folder picked by process bitness. Batch mode
 * hands over to MainBatch with no window. Interactive mode themes the application, starts
 * MainViewModel and shows MainWindow bound to it only if that start succeeds, and on exit passes
 * the recorded shutdown flag to the view model.
 */
namespace ReflexClient
{
    using System;
    using System.Linq;
    using System.Windows;
    using System.IO;
    using System.Reflection;
    using System.Windows.Forms.Integration;
    using CalreVo.Wpf;
    using JetBrains.Annotations;
    using static System.Environment;

    /// <summary>
    /// Logique d'interaction pour App.xaml
    /// </summary>
    public partial class App : Application
    {
        /// <summary>
        /// ViewModel de la MainWindow ;
        /// </summary>
        private MainViewModel p_mainViewModel;
        private MainBatch p_mainBatch;
        private MainWindow p_mainWindow;

        private BindingErrorListener p_bindingErrorListener;

        /// <summary>
        /// Set only when the session ends because of a system shutdown; a logoff leaves it false.
        /// </summary>
        private bool p_sessionEnding = false;

        bool p_batch;

        protected override void OnStartup([NotNull] StartupEventArgs e)
        {
            base.OnStartup(e);

            // Matches a whole argument, ignoring case, so "BATCH" counts but "batchmode" does not.
            p_batch = GetCommandLineArgs().Contains("batch", StringComparer.OrdinalIgnoreCase);
            // Registered before the branch so both batch and interactive runs can resolve
            // ReflexCube assemblies.
            AppDomain.CurrentDomain.AssemblyResolve += Load_Assemblies;
            

            if (p_batch)
            {
                p_mainBatch = new MainBatch();
                p_mainBatch.Demarrer();
                // p_mainViewModel stays null on this path, which is why OnExit tests p_batch
                // before using it.
                return;
            }


            WindowsFormsHost.EnableWindowsFormsInterop();
            // The Metro theme and accent the windows' brushes come from (BaseLight, Blue); MainViewModel then applies the user's
            MahApps.Metro.ThemeManager.ChangeAppStyle(this, MahApps.Metro.ThemeManager.GetAccent("Blue"), MahApps.Metro.ThemeManager.GetAppTheme("BaseLight"));

            p_mainViewModel = new MainViewModel();
            p_mainWindow = new MainWindow();
            // Licence refused, no base or login given up: the application is shutting down
            if (!p_mainViewModel.Demarrer())
                return;

            p_mainWindow.DataContext = p_mainViewModel;
            p_mainWindow.Show();
        }

        protected override void OnSessionEnding([NotNull] SessionEndingCancelEventArgs e)
        {
            base.OnSessionEnding(e);

            if (e.ReasonSessionEnding == ReasonSessionEnding.Shutdown)
            {
                p_sessionEnding = true;
            }
        }

        protected override void OnExit([NotNull] ExitEventArgs e)
        {
            if (!p_batch)
                p_mainViewModel.Application_Terminer(p_sessionEnding);
            
            base.OnExit(e);
        }

        // ReSharper disable once UnusedParameter.Local
        private Assembly Load_Assemblies(object p_sender, ResolveEventArgs p_args)
            // ReSharper restore UnusedParameter.Local
        {

            if (!p_args.Name.StartsWith("ReflexCube")) return null;
            {
                var fichier_dll = p_args.Name.Split(',')[0] + ".dll";
                var fichier_exe = Path.Combine(AppDomain.CurrentDomain.SetupInformation.ApplicationBase,
       Is64BitProcess ? @"R3PROG\ReflexCube\win-x64" : "ReflexCube", fichier_dll);

                // Returning null when the file is missing lets the runtime report its normal load
                // failure.
                return File.Exists(fichier_exe) ? Assembly.LoadFile(fichier_exe) : null;
            }



        }
    }
}
