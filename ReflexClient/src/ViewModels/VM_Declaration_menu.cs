using ReflexClient.AppLayer;
using ReflexClient.Common;
using ReflexClient.Fenetres;

namespace ReflexClient.ViewModels
{
    /// <summary>
    /// View model of the synchronisation popup of the main window: its journal buttons open the
    /// journal of the CRM, agenda or contacts synchronisation over the main window, as the
    /// preferences' links do (the popup's other buttons run the synchronisations through the
    /// main view model's commands).
    /// </summary>
    public class VM_Declaration_menu : ViewModelBase
    {
        private readonly clsWinPreferences_Wrapper _wrapper;

        public VM_Declaration_menu(claBag p_oBag, ClaAppLayer p_oBaseCliente) : base(p_oBag, p_oBaseCliente)
        {
            _wrapper = new clsWinPreferences_Wrapper(p_oBag, p_oBaseCliente);
        }

        public void ActiverCrm(WindowBase p_Fenetre)
        {
            _wrapper.Navigate_Journal_Synchro_crm(p_Fenetre);
        }

        public void ActiverAgenda(WindowBase p_Fenetre)
        {
            _wrapper.Navigate_Journal_Synchro_agenda(p_Fenetre);
        }

        public void ActiverContact(WindowBase p_Fenetre)
        {
            _wrapper.Navigate_Journal_Synchro_contact(p_Fenetre);
        }
    }
}
