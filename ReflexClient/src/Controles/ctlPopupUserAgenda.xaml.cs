/*
 * Code-behind for a popup user control whose constructor only loads its XAML layout and adds no
 * behaviour.
 */
using ReflexClient.ViewModels;
using System.Windows;
using System.Windows.Controls;

namespace ReflexClient.Controles
{
    /// <summary>
    /// Logique d'interaction pour ctlPopupUserAgenda.xaml
    /// </summary>
    public partial class ctlPopupUserAgenda : UserControl
    {
        public ctlPopupUserAgenda()
        {
            InitializeComponent();
        }
    }
}
