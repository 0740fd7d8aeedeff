/*
 * Code-behind for a user control whose constructor only loads its XAML-defined content through
 * InitializeComponent.
 */
using System.Windows;
using System.Windows.Controls;

namespace ReflexClient.Views
{
    /// <summary>
    /// Logique d'interaction pour ViewCubeTableau.xaml
    /// </summary>
    public partial class ViewCubeTableau : UserControl
    {
        public ViewCubeTableau()
        {
            InitializeComponent();
        }
    }
}
