using System.Windows.Input;
using ReflexClient.AppLayer;
using ReflexClient.Common;

namespace ReflexClient.ViewModels
{
    /// <summary>
    /// View model of the synchronisation popup of the main window: each button starts the
    /// synchronisation of the CRM, the agenda or the contacts through the main view model, which
    /// checks the locks and shows the result.
    /// </summary>
    public class VM_Declaration_menu : ViewModelBase
    {
        public VM_Declaration_menu(claBag p_oBag, ClaAppLayer p_oBaseCliente) : base(p_oBag, p_oBaseCliente)
        {
        }

        public void ActiverCrm(WindowBase p_Fenetre)
        {
            Executer(MainViewModel.DefInstance?.cmd_Synchroniser_CRM);
        }

        public void ActiverAgenda(WindowBase p_Fenetre)
        {
            Executer(MainViewModel.DefInstance?.cmd_Synchroniser_Agenda);
        }

        public void ActiverContact(WindowBase p_Fenetre)
        {
            Executer(MainViewModel.DefInstance?.cmd_Synchroniser_Contact);
        }

        private static void Executer(ICommand p_Commande)
        {
            if (p_Commande != null && p_Commande.CanExecute(null))
                p_Commande.Execute(null);
        }
    }
}
