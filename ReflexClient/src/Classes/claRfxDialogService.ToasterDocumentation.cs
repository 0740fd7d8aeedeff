using System;
using System.Windows;
using ToastNotifications;
using ToastNotifications.Lifetime;
using ToastNotifications.Position;

namespace ReflexClient.Classes
{
    public partial class claRfxDialogService
    {
        /// <summary>
        /// The error toasts: at the owner's bottom right corner, and they stay twice as long as
        /// the others (10 seconds), five at most.
        /// </summary>
        private static void Configurer_Toaster_JSon(NotifierConfiguration p_Configuration, Window p_ParentWindow)
        {
            p_Configuration.LifetimeSupervisor = new TimeAndCountBasedLifetimeSupervisor(TimeSpan.FromSeconds(10), MaximumNotificationCount.FromCount(5));
            p_Configuration.PositionProvider = new WindowPositionProvider(p_ParentWindow, Corner.BottomRight, 10, 10);
            p_Configuration.DisplayOptions.Width = 350;
        }

        /// <summary>A file named by a text resource of the application (the documentation menus).</summary>
        public void Start_Process_File(int p_IdTexte_Fichier, bool p_with_language_suffix = false)
        {
            Start_Process_File(this.moBag.Local.GetText(Asy.IdRes, p_IdTexte_Fichier, ""), p_with_language_suffix);
        }
    }

    /// <summary>Folders of the application, relative to its own folder.</summary>
    internal static class Pro
    {
        internal static class Path2
        {
            internal static class Cons
            {
                /// <summary>The documents shipped with the application (user manual, update notes).</summary>
                internal const string DirRootDos = @"Documentation\";
            }
        }
    }
}
