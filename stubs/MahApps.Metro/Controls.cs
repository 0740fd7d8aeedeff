// Stand-in for MahApps.Metro's controls (the library is not served): only the members ReflexClient
// calls, each a plain WPF control underneath (a MetroWindow is a Window, a ToggleSwitch a ToggleButton...),
// with WPF's own look and no drawing of its own.
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Markup;

[assembly: XmlnsDefinition("http://metro.mahapps.com/winfx/xaml/controls", "MahApps.Metro.Controls")]
[assembly: XmlnsPrefix("http://metro.mahapps.com/winfx/xaml/controls", "mah")]

namespace MahApps.Metro.Controls
{
    /// <summary>
    /// The controls keep MahApps's names and dependency properties so that XAML and code still bind
    /// to them, and only their value rules are kept. ToggleSwitch swaps its label when checked,
    /// Tile shows its Title, and NumericUpDown and RangeSlider clamp their values to their ranges.
    /// </summary>
    public class MetroWindow : Window
    {
    }

    /// <summary>Watermark text attached to a TextBox (kept, not drawn).</summary>
    public static class TextBoxHelper
    {
        public static readonly DependencyProperty WatermarkProperty = DependencyProperty.RegisterAttached(
            "Watermark", typeof(string), typeof(TextBoxHelper), new FrameworkPropertyMetadata(string.Empty));

        public static string GetWatermark(DependencyObject obj) { return (string)obj.GetValue(WatermarkProperty); }

        public static void SetWatermark(DependencyObject obj, string value) { obj.SetValue(WatermarkProperty, value); }
    }

    /// <summary>An on/off switch: a ToggleButton whose content is OnLabel or OffLabel.</summary>
    public class ToggleSwitch : ToggleButton
    {
        public static readonly DependencyProperty OnLabelProperty = DependencyProperty.Register(
            nameof(OnLabel), typeof(string), typeof(ToggleSwitch), new PropertyMetadata("On", OnLabelChanged));

        public static readonly DependencyProperty OffLabelProperty = DependencyProperty.Register(
            nameof(OffLabel), typeof(string), typeof(ToggleSwitch), new PropertyMetadata("Off", OnLabelChanged));

        public event EventHandler IsCheckedChanged;

        public ToggleSwitch()
        {
            IsChecked = false;
            UpdateContent();
        }

        public string OnLabel
        {
            get { return (string)GetValue(OnLabelProperty); }
            set { SetValue(OnLabelProperty, value); }
        }

        public string OffLabel
        {
            get { return (string)GetValue(OffLabelProperty); }
            set { SetValue(OffLabelProperty, value); }
        }

        private static void OnLabelChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            ((ToggleSwitch)d).UpdateContent();
        }

        private void UpdateContent()
        {
            Content = IsChecked == true ? OnLabel : OffLabel;
        }

        protected override void OnChecked(RoutedEventArgs e)
        {
            base.OnChecked(e);
            UpdateContent();
            IsCheckedChanged?.Invoke(this, EventArgs.Empty);
        }

        protected override void OnUnchecked(RoutedEventArgs e)
        {
            base.OnUnchecked(e);
            UpdateContent();
            IsCheckedChanged?.Invoke(this, EventArgs.Empty);
        }
    }

    /// <summary>A tile: a Button with a Title, shown as its content.</summary>
    public class Tile : Button
    {
        /// <summary>
        /// Setting Title replaces the Tile's Content in this stub. MahApps's Tile shows its Title
        /// in a strip of its own beside whatever Content it holds.
        /// </summary>
        public static readonly DependencyProperty TitleProperty = DependencyProperty.Register(
            nameof(Title), typeof(string), typeof(Tile), new PropertyMetadata(null, (d, e) => ((Tile)d).Content = e.NewValue));

        public string Title
        {
            get { return (string)GetValue(TitleProperty); }
            set { SetValue(TitleProperty, value); }
        }
    }

    /// <summary>A number kept between Minimum and Maximum, stepped by Interval.</summary>
    public class NumericUpDown : Control
    {
        public static readonly DependencyProperty MinimumProperty = DependencyProperty.Register(
            nameof(Minimum), typeof(double), typeof(NumericUpDown), new PropertyMetadata(double.MinValue, OnRangeChanged));

        public static readonly DependencyProperty MaximumProperty = DependencyProperty.Register(
            nameof(Maximum), typeof(double), typeof(NumericUpDown), new PropertyMetadata(double.MaxValue, OnRangeChanged));

        /// <summary>
        /// Interval is stored here but never applied. With no template there are no up and down
        /// buttons or text box to step or type a value, unlike MahApps's NumericUpDown.
        /// </summary>
        public static readonly DependencyProperty IntervalProperty = DependencyProperty.Register(
            nameof(Interval), typeof(double), typeof(NumericUpDown), new PropertyMetadata(1d));

        public static readonly DependencyProperty ValueProperty = DependencyProperty.Register(
            nameof(Value), typeof(double?), typeof(NumericUpDown),
            new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, null, CoerceValue));

        public double Minimum { get { return (double)GetValue(MinimumProperty); } set { SetValue(MinimumProperty, value); } }
        public double Maximum { get { return (double)GetValue(MaximumProperty); } set { SetValue(MaximumProperty, value); } }
        public double Interval { get { return (double)GetValue(IntervalProperty); } set { SetValue(IntervalProperty, value); } }
        public double? Value { get { return (double?)GetValue(ValueProperty); } set { SetValue(ValueProperty, value); } }

        private static void OnRangeChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            d.CoerceValue(ValueProperty);
        }

        private static object CoerceValue(DependencyObject d, object value)
        {
            if (value == null) return null;
            var n = (NumericUpDown)d;
            return Math.Max(n.Minimum, Math.Min(n.Maximum, (double)value));
        }
    }

    public delegate void RangeSelectionChangedEventHandler(object sender, RangeSelectionChangedEventArgs e);

    public class RangeSelectionChangedEventArgs : RoutedEventArgs
    {
        public RangeSelectionChangedEventArgs(double newLowerValue, double newUpperValue, double oldLowerValue, double oldUpperValue)
        {
            NewLowerValue = newLowerValue;
            NewUpperValue = newUpperValue;
            OldLowerValue = oldLowerValue;
            OldUpperValue = oldUpperValue;
        }

        public double NewLowerValue { get; }
        public double NewUpperValue { get; }
        public double OldLowerValue { get; }
        public double OldUpperValue { get; }
    }

    /// <summary>A range between LowerValue and UpperValue inside Minimum..Maximum.</summary>
    public class RangeSlider : RangeBase
    {
        public static readonly RoutedEvent RangeSelectionChangedEvent = EventManager.RegisterRoutedEvent(
            nameof(RangeSelectionChanged), RoutingStrategy.Bubble, typeof(RangeSelectionChangedEventHandler), typeof(RangeSlider));

        public static readonly DependencyProperty LowerValueProperty = DependencyProperty.Register(
            nameof(LowerValue), typeof(double), typeof(RangeSlider),
            new FrameworkPropertyMetadata(0d, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, OnLowerChanged, CoerceLower));

        public static readonly DependencyProperty UpperValueProperty = DependencyProperty.Register(
            nameof(UpperValue), typeof(double), typeof(RangeSlider),
            new FrameworkPropertyMetadata(0d, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, OnUpperChanged, CoerceUpper));

        public event RangeSelectionChangedEventHandler RangeSelectionChanged
        {
            add { AddHandler(RangeSelectionChangedEvent, value); }
            remove { RemoveHandler(RangeSelectionChangedEvent, value); }
        }

        public double LowerValue { get { return (double)GetValue(LowerValueProperty); } set { SetValue(LowerValueProperty, value); } }
        public double UpperValue { get { return (double)GetValue(UpperValueProperty); } set { SetValue(UpperValueProperty, value); } }

        protected override void OnMinimumChanged(double oldMinimum, double newMinimum)
        {
            base.OnMinimumChanged(oldMinimum, newMinimum);
            CoerceValue(LowerValueProperty);
            CoerceValue(UpperValueProperty);
        }

        protected override void OnMaximumChanged(double oldMaximum, double newMaximum)
        {
            base.OnMaximumChanged(oldMaximum, newMaximum);
            CoerceValue(UpperValueProperty);
            CoerceValue(LowerValueProperty);
        }

        private static object CoerceLower(DependencyObject d, object value)
        {
            var s = (RangeSlider)d;
            return Math.Max(s.Minimum, Math.Min((double)value, s.UpperValue));
        }

        private static object CoerceUpper(DependencyObject d, object value)
        {
            var s = (RangeSlider)d;
            return Math.Min(s.Maximum, Math.Max((double)value, s.LowerValue));
        }

        private static void OnLowerChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var s = (RangeSlider)d;
            s.RaiseEvent(new RangeSelectionChangedEventArgs((double)e.NewValue, s.UpperValue, (double)e.OldValue, s.UpperValue) { RoutedEvent = RangeSelectionChangedEvent });
        }

        private static void OnUpperChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var s = (RangeSlider)d;
            s.RaiseEvent(new RangeSelectionChangedEventArgs(s.LowerValue, (double)e.NewValue, s.LowerValue, (double)e.OldValue) { RoutedEvent = RangeSelectionChangedEvent });
        }
    }
}
