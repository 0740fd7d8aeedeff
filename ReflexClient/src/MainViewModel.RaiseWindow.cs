/*
 * Brings forward the window that asked for an operation: a WPF window first, else a Windows Forms
 * form, else the application's main window. Any exception raised while activating is swallowed.
 */
using System.Windows;

namespace ReflexClient
{
    public partial class MainViewModel
    {
        private void Raise_Window(ReflexClient.Common.ActionRequestEventArgs p_Selection)
        {
            try
            {
                // -----------------------------------
                // -- On prend en priorité la fenetre
                // -- qui a demandé l'opération
                // -----------------------------------

                Window wpfFen = p_Selection.Parent_Window as Window;
                if (wpfFen != null)
                {
                    wpfFen.Activate();
                    return;
                }

                // Parent_Window may hold a window from either toolkit, so each type is tried by
                // cast in turn.
                System.Windows.Forms.Form fOldFen = p_Selection.Parent_Window as System.Windows.Forms.Form;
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
