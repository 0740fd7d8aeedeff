/*
 * WPF user control built entirely from its XAML markup.
 */
using System.Windows.Controls;

namespace ReflexClient.Views
{
    public partial class PageVide : UserControl
    {
        public PageVide()
        {
            // Loads the markup's elements; without this call nothing appears.
            this.InitializeComponent();
        }
    }
}
