/*
 * A popup whose buttons forward to a VM_Declaration_menu, passing along the parent WindowBase.
 * That view model is built in This_Loaded from the window's Bag and BaseCliente, so every button
 * handler relies on Loaded having run first. The sync toggles save the automatic synchronisation
 * settings through the shared MainViewModel instance.
 */
using ReflexClient.ViewModels;
using System.Windows;
using System.Windows.Controls;
using CalreVo.Wpf;

namespace ReflexClient.Controles
{
    /// <summary>
    /// Logique d'interaction pour ctlPopupSynchro.xaml
    /// </summary>
    public partial class ctlPopupSynchro : MetroBasePopup
    {
        /// <summary>
        /// Stays null until This_Loaded runs.
        /// </summary>
        VM_Declaration_menu ViewModel;
        WindowBase fenetrePrincipale;
        public ctlPopupSynchro()
        {
            InitializeComponent();
        }

        private void ActiverCrm_Click(object sender, RoutedEventArgs e)
        {
            ViewModel.ActiverCrm(fenetrePrincipale);
        }

        private void ActiverAgenda_Click(object sender, RoutedEventArgs e)
        {
            ViewModel.ActiverAgenda(fenetrePrincipale);
        }

        private void btn_journal_CRM_Click(object sender, RoutedEventArgs e)
        {

        }

        private void btn_journal_contact_Click(object sender, RoutedEventArgs e)
        {
            ViewModel.ActiverContact(fenetrePrincipale);
        }

        // Les interrupteurs, liés au modèle de la fenêtre principale, enregistrent la configuration des synchronisations automatiques
        private void tsw_Synchro_Click(object sender, RoutedEventArgs e)
        {
            MainViewModel.DefInstance.Synchronisation_Sauver_Configuration();
        }

        private void This_Loaded(object sender, RoutedEventArgs e)
        {
            // A direct cast, so it throws if the parent window is not a WindowBase.
            fenetrePrincipale = (WindowBase)ParentWindow;
            ViewModel = new VM_Declaration_menu(fenetrePrincipale.Bag, fenetrePrincipale.BaseCliente);
        }
    }
}
