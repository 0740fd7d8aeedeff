using ReflexClient.Fenetres;
using System.Windows;
using System.Windows.Controls;
using CalreVo.Wpf;

namespace ReflexClient.Controles
{
    /// <summary>
    /// Interaction logic for ctlPopupProfil.xaml
    /// </summary>
    public partial class ctlPopupProfil : MetroBasePopup
    {
        /// <summary>
        /// constructeur
        /// </summary>
        public ctlPopupProfil()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// événement clic modifier le mot de passe
        /// </summary>
        public event RoutedEventHandler btnModifierPasswordClick;
        /// <summary>
        /// événement clic préférence
        /// </summary>
        public event RoutedEventHandler btnPreferencesClick;

        private void btn_Modifier_Password_Click(object sender, RoutedEventArgs e)
        {
            btnModifierPasswordClick?.Invoke(this, e);
        }

        private void btn_Preferences_Click(object sender, RoutedEventArgs e)
        {
            btnPreferencesClick?.Invoke(this, e);
        }
    }
}
