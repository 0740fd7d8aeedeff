using MahApps.Metro;
using MahApps.Metro.IconPacks;
using Microsoft.Win32;
using ReflexClient.Classes;
using ReflexClient.Fenetres;
using System;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Threading;
using ToastNotifications;
using CalreVo.Wpf;
using CalreVo.Wpf.Metro;
using static ReflexClient.Classes.claRfxSynchroAgenda;
using static ReflexClient.Classes.claRfxSynchroContact;

namespace ReflexClient
{
    public partial class MainViewModel : ViewModels.ViewModelBase
    {
        #region Notifications

        /// <summary>
        /// Ecoute les exceptions sur les threads d'interface.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnApplicationDispatcherError(object sender, DispatcherUnhandledExceptionEventArgs e)
        {
            _session.OnApplicationDispatcherError(e, "Une erreur fatale est survenue dans le thread d'interface.");
        }
        /// <summary>
        /// Ecoute les exceptions sur les threads en arrière-plan.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnApplicationError(object sender, UnhandledExceptionEventArgs e)
        {
            _session.OnApplicationError((Exception)e.ExceptionObject, "Une erreur fatale est survenue en arrière-plan.");
        }
        /// <summary>
        /// Ecoute les exceptions se trouvants dans des tâches.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnTaskError(object sender, UnobservedTaskExceptionEventArgs e)
        {
            _session.OnTaskError(e.Exception);
        }
        #endregion
    }
}
