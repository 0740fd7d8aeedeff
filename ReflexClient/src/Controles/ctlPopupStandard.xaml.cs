/*
 * Code-behind for a standard popup. It only loads its XAML content through InitializeComponent and
 * adds no behaviour of its own.
 */
using System.Windows;
using System.Windows.Controls;
using CalreVo.Wpf;

namespace ReflexClient.Controles
{
    /// <summary>
    /// Interaction logic for ctlPopupStandard.xaml
    /// </summary>
    public partial class ctlPopupStandard : MetroBasePopup    
    {

        public ctlPopupStandard()
        {
            this.InitializeComponent();
        }
    }
}
