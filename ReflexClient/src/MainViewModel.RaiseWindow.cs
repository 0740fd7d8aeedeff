using System.Windows;

namespace ReflexClient
{
    public partial class MainViewModel
    {
        private void Raise_Window(ReflexClient.Common.ActionRequestEventArgs a)
        {
            try
            {
                // -----------------------------------
                // -- On prend en priorité la fenetre
                // -- qui a demandé l'opération
                // -----------------------------------

                Window xfen = a.Parent_Window as Window;
                if (xfen != null)
                {
                    xfen.Activate();
                    return;
                }

                System.Windows.Forms.Form fOldFen = a.Parent_Window as System.Windows.Forms.Form;
                if (fOldFen != null)
                    fOldFen.Activate();
                else
                    Application.Current.MainWindow.Activate();
            }
            catch
            { }
        }
    }
}
