/*
 * A tool bar button whose pressed state, IsChecked, is a dependency property that starts false and
 * binds two-way by default, so a bound view model sees each toggle.
 */
using System.Windows;

namespace CalreVo.Wpf
{
    /// <summary>A tool bar button that can stay pressed (IsChecked) and reports its clicks.</summary>
    public partial class MetroToolButton : MetroBaseButton
    {
        public static readonly DependencyProperty IsCheckedProperty = DependencyProperty.Register(
            nameof(IsChecked), typeof(bool), typeof(MetroToolButton),
            new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault));

        public MetroToolButton()
        {
            InitializeComponent();
        }

        public bool IsChecked
        {
            get { return (bool)GetValue(IsCheckedProperty); }
            set { SetValue(IsCheckedProperty, value); }
        }

        /// <summary>
        /// Hides the base class's Click; MetroToolButton_Click re-raises it with this button as
        /// sender.
        /// </summary>
        public new event RoutedEventHandler Click;

        private void MetroToolButton_Click(object sender, RoutedEventArgs e)
        {
            Click?.Invoke(this, e);
        }
    }
}
