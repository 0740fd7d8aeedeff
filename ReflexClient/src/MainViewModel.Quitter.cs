/*
 * Quits the application in order: input is locked, open windows and the current page are closed,
 * the theme and accent are saved to the user settings, then the session is closed on a background
 * thread before Application_Terminer runs. Any exception ends the application at once.
 */
using System;
using System.Threading.Tasks;
using MahApps.Metro;
using ReflexClient.ViewModels;

namespace ReflexClient
{
  public partial class MainViewModel : ViewModelBase
  {
        #region Fermeture de l'application

        // Ferme les fenêtres et l'onglet courant, mémorise l'apparence (thème et couleur d'accent)
        // puis termine la session. En cas d'erreur, l'application est arrêtée.
        private async void Application_Quitter()
        {
            try
            {
                string vsMessage = _oLocal.GetText(Asy.IdRes, global::ar.a("", 57927), global::ar.a("", 57506), Array.Empty<string>());
                // If the input lock is refused, quitting is abandoned and nothing is closed or
                // saved.
                if (!Application_Verrouiller_Saisie(string.Concat(vsMessage, global::ar.a("", 59507)), false)) return;

                Application_Preparer_Fermeture();
                Application_Fermer_Fenetres_Detail(null);
                Application_Fermer_page_courante();

                // Sauvegarde de l'apparence courante
                Tuple<AppTheme, Accent> vStyle = ThemeManager.DetectAppStyle(System.Windows.Application.Current);
                _oBaseCliente.UserBaseSettings.Apparence_Theme = vStyle.Item1.Name;
                _oBaseCliente.UserBaseSettings.Apparence_Couleur_Accent = vStyle.Item2.Name;
                _oBaseCliente.UserBaseSettings.Save();
                _oBag.UserGlobalSettings.Save();

                // ContinueWith runs Application_Terminer whether Application_Fermer_Session
                // returned, threw or was cancelled, so it must inspect the task it receives.
                await Task.Run(new Func<bool>(Application_Fermer_Session)).ContinueWith(new Action<Task<bool>>(Application_Terminer));
            }
            catch
            {
                System.Windows.Application.Current.Shutdown();
            }
        }

        #endregion
  }
}
