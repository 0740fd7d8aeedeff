/*
 * Code-behind for a progress-ring control that loads its XAML layout and exposes a bindable
 * Message text through a WPF dependency property.
 */
using System.Windows;
using System.Windows.Controls;

namespace ReflexClient.Controles
{
    /// <summary>
    /// Logique d'interaction pour ctlProgressRing.xaml
    /// </summary>
    public partial class ctlProgressRing : UserControl
    {
        public ctlProgressRing()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Message defaults to an empty string; changing it triggers a re-render, and bindings to
        /// it are two-way unless set otherwise.
        /// </summary>
        public static readonly DependencyProperty MessageProperty = DependencyProperty.Register("Message",
            typeof(string), typeof(ctlProgressRing),
            new FrameworkPropertyMetadata(string.Empty, FrameworkPropertyMetadataOptions.AffectsRender | FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        [System.ComponentModel.Description("Message"), System.ComponentModel.Category("Controle")]
        [System.ComponentModel.Browsable(true)]
        [System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]

        public string Message
        {
            // Wrapper only; WPF bindings and styles bypass it and use MessageProperty directly.
            get { return (string)GetValue(MessageProperty); }
            set { SetValue(MessageProperty, value); }
        }
    }
}
