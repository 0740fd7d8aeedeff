/*
 * A button control with an activation flag and a bar brush, both dependency properties that bind
 * two-way by default and trigger a re-render when they change. The click handler does nothing
 * while IsActive is false; otherwise it unchecks _btn and raises this class's own Click event,
 * which hides the inherited one and passes this control's sender and arguments on to subscribers.
 */
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace CalreVo.Wpf
{
    /// <summary>
    /// Interaction logic for MetroToolColorButton.xaml
    /// </summary>
    public partial class MetroToolColorButton : MetroBaseButton
    {
        #region public properties
        /// <summary>
        /// Defaults to true, so a new button forwards clicks until something sets it to false;
        /// two-way binding lets a bound source both set and receive the flag.
        /// </summary>
        public static readonly DependencyProperty IsActiveProperty =
            DependencyProperty.Register("IsActive", typeof(bool), typeof(MetroToolColorButton),
            new FrameworkPropertyMetadata(true, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault
                | FrameworkPropertyMetadataOptions.AffectsRender));

        [Description("IsActive"), Category("Controle"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public bool IsActive
        {
            get { return (bool)GetValue(IsActiveProperty); }
            set { SetValue(IsActiveProperty, value); }
        }

        /// <summary>
        /// Defaults to Brushes.Black; AffectsRender makes assigning a new brush redraw the control.
        /// </summary>
        public static readonly DependencyProperty BarColorBrushProperty =
            DependencyProperty.Register("BarColorBrush", typeof(Brush), typeof(MetroToolColorButton),
            new FrameworkPropertyMetadata(Brushes.Black, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault
                | FrameworkPropertyMetadataOptions.AffectsRender));

        [Description("BarColor"), Category("Controle"), Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public Brush BarColorBrush
        {
            get { return (Brush)GetValue(BarColorBrushProperty); }
            set { SetValue(BarColorBrushProperty, value); }
        }
        #endregion

        #region "CTORs"
        public MetroToolColorButton() : base()
        {
            InitializeComponent();
        }
        #endregion

        #region events
        private void MetroToolColorButton_Click(object sender, RoutedEventArgs e)
        {
            // An inactive button swallows the click, so _btn keeps its state and subscribers are
            // not called.
            if (!IsActive)
                return;

            // Unchecking happens before subscribers run, so they already see _btn unchecked.
            _btn.IsChecked = false;

            // The event is null when nobody has subscribed, and this check avoids invoking a null
            // delegate.
            if (Click != null)
                Click(this, e);
        }
        #endregion

        #region "public events"
        /// <summary>
        /// Declared with new, so it hides the inherited Click, and the handler above is the only
        /// code here that raises it.
        /// </summary>
        [Browsable(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public new event RoutedEventHandler Click;
        #endregion
    }
}
